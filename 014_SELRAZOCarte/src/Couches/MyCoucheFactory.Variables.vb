' Attribute-side behaviour of a map layer that is also the list of its drawn items: classifying a
' variable, selecting items, editing the layer's attribute table and switching its analysis
' variable. Several methods lean on the same two indices: ValeurIndex picks the analysed variable
' in Variables, and each item's IndexPostionDansFichier links it to its 1-based row in
' TableSELRAZO. Table edits follow one pattern: every row is copied into a temporary MyTable, the
' table is closed, the temp file is copied over its file and deleted, and Fichier is assigned
' again so the table reads the new content. After classes or schemas change, the layer redraws
' (ReDrawIA), the map rebuilds its final bitmap (RedrawBMPFinal), and the control is invalidated,
' in that order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms

Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Index
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Divers

Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Formes.Discretisation

Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Windows.Forms.Librairies

Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Transformations
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Carte.Formes.Tools

Namespace Couches

Partial Public MustInherit Class MyCoucheFactory
    Inherits List(Of MyCoucheItemFactory)
    Implements ICoucheMSH, IAttributable, IEtiquettable, IRequetable

#Region "Shape"
    ''' <summary>
    ''' Opens the NbClasses dialog for a numeric analysis variable and, on OK, builds quartile-style
    ''' classes from the chosen bounds, opens the chosen schema and redraws the map. It returns True
    ''' only on OK. Exit Function and Return Nothing both yield False, for a layer whose values are
    ''' all missing, a missing variable or a categorical variable.
    ''' </summary>
    Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile

        Dim IC As NbClasses

        Dim message As String = ""
        If Me.IsAllMissingValues() Then
            LANGMESSAGES.GetAvertissement("Carte.177")
            Exit Function
        End If
        Dim myVar As MyVariable
        myVar = Me.Variables(Me.ValeurIndex)
        If myVar Is Nothing Then Exit Function
        If myVar.mType = Selrazo.Parseur.MyVariable.TypeDeVariable.C Then
            'Interdis Données categorie
            LANGMESSAGES.GetAvertissement("Carte.178")
            Return Nothing
        Else
            IC = New NbClasses(Me)
            ' The dialog is closed and disposed on both the OK and the cancel path.
            If IC.ShowDialog() = DialogResult.OK Then
                IC.Visible = False
                Me.TypeDeSchema = IC.mTypeSchema
                ' Classes are built before the schema is opened, so the schema is applied to the
                ' new intervals.
                Me.CreeClasseQuartilesSansRedraw(IC.mBornes.Nom)
                ' The schema named in SchCoul is applied only when it exists in the catalogue for
                ' the chosen schema type; otherwise the layer keeps its previous schema of that
                ' kind.
                Select Case IC.mTypeSchema
                    Case TypeDeSchemaEnum.Couleurs, TypeDeSchemaEnum.TexteEtiquettes, TypeDeSchemaEnum.FondEtiquettes
                        If MySchemaCouleurs.Instance.ContainsKey(IC.SchCoul.Text) Then
                            Me.SchemaDeCouleurs = IC.SchCoul.Text
                            Me.OuvreSchemaCouleur(IC.SchCoul.Text, False, IC.IsInvCol.Checked)
                        End If
                    Case TypeDeSchemaEnum.Puces
                        If MySchemaPuces.Instance.ContainsKey(IC.SchCoul.Text) Then
                            Me.SchemaDePuces = IC.SchCoul.Text
                            Me.OuvreSchemaPuce(IC.SchCoul.Text, False, IC.IsInvCol.Checked)
                        End If
                    Case TypeDeSchemaEnum.Bordures
                        If MySchemaBords.Instance.ContainsKey(IC.SchCoul.Text) Then
                            Me.SchemaDeBordures = IC.SchCoul.Text
                            Me.OuvreSchemaBordure(IC.SchCoul.Text, False, IC.IsInvCol.Checked)
                        End If
                    Case TypeDeSchemaEnum.Fleches
                        If MySchemaFleches.Instance.ContainsKey(IC.SchCoul.Text) Then
                            Me.SchemaDeFleches = IC.SchCoul.Text
                            Me.OuvreSchemaFleche(IC.SchCoul.Text, False, IC.IsInvCol.Checked)
                        End If
                End Select

                ' The progress bar is set to two steps, which match the layer redraw and the final
                ' bitmap rebuild that follow.
                Carte.onInitialiseProgressBar(2)
                Carte.onDemarreProgress()
                Me.ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.onFinProgress()
                Carte.Invalidate()
                IC.Close()
                IC.Dispose()
                Return True
            Else
                IC.Close()
                IC.Dispose()
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Re-applies the current analysis variable, by name, from the table's attribute list and
    ''' re-applies its classes without redrawing. It does nothing when the layer has no intervals,
    ''' since no intervals means no classification.
    ''' </summary>
    Public Sub RefreshAnalyseSansRedraw()
        ''on teste le nombres de classes egales à 0 ==> pas de discretisation
        If Me.Intervals.Count > 0 Then
            Dim MV As Selrazo.Parseur.MyVariable = TableSELRAZO.VariablesAttributs()(Me.ValeurIndex)
            If MV Is Nothing Then Exit Sub

            If ValueType = Fonctions.TypeValeur.Categorielle Then
                Me.SetCategorieVar(MV.Nom, False, False)
            Else
                Me.SetValeurVar(MV.Nom, False, False)
            End If


            ' ValueType is tested again here because SetValeurVar or SetCategorieVar may have
            ' changed it above; a numeric variable becomes Numerique and a C variable becomes
            ' Categorielle.
            If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                Me.AppliquerCategoriesSansRedraw()
            Else
                Me.AppliquerIntervallesSansRedraw()
            End If

        End If
    End Sub
#End Region

#Region "Selection"
    ''' <summary>
    ''' Item indices (positions in this list) of the selected items; SelectALL and
    ''' VisualiserDonneesSelection work on the same mSelectedIDs through this property.
    ''' </summary>
    Public Property SelectedIDs() As MyRowIDArray
        Get
            Return mSelectedIDs
        End Get
        Set(ByVal value As MyRowIDArray)
            mSelectedIDs = value
        End Set
    End Property
    Public Sub Rechercher() Implements IAttributable.Rechercher
        If TableSELRAZO Is Nothing Then Exit Sub
        Me.ActiverCouche() 'Assume couche active
        Where(False, True)
    End Sub
    ''' <summary>
    ''' Opens the data search tool window for this layer. The function never assigns a result, so it
    ''' returns Nothing on every path, including when the table is missing or empty.
    ''' </summary>
    Public Function Where(ByVal modal As Boolean, ByVal ShowData As Boolean) As Object
        If TableSELRAZO Is Nothing OrElse TableSELRAZO.N <= 0 Then Exit Function
        ToolWindowFactory.AfficherToolsRechercheDonnees(Me.CarteControl, Me, modal, ShowData)
    End Function
    Public Function Where(ByVal Phrase As String, ByVal ShowData As Boolean) As MyRowIDArray
        ' When TableSELRAZO is Nothing, the previous selection is kept, redrawn and returned.
        If TableSELRAZO IsNot Nothing Then SelectedIDs = TableSELRAZO.Where(Phrase, -1)
        CarteControl.P.Invalidate()
        ' The selected data are shown only when at least one row matched and ShowData is True;
        ' onSelectionActivated is raised in either case.
        If SelectedIDs.Count > 0 And ShowData = True Then
            VisualiserDonneesSelection()
        End If
        CarteControl.onSelectionActivated()
        Return SelectedIDs
    End Function
    ''' <summary>
    ''' Same flow as the phrase overload, but the query is a single variable compared to a value,
    ''' with case sensitivity and partial matching chosen by the caller.
    ''' </summary>
    Public Function Where(ByVal Variable As String, ByVal Valeur As String, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean, ByVal ShowData As Boolean) As MyRowIDArray
        If TableSELRAZO IsNot Nothing Then SelectedIDs = TableSELRAZO.Where(Variable, Valeur, CaseSensitive, Partielle, -1)
        CarteControl.P.Invalidate()
        If SelectedIDs.Count > 0 And ShowData = True Then
            VisualiserDonneesSelection()
        End If
        CarteControl.onSelectionActivated()
        Return SelectedIDs
    End Function
    ''' <summary>
    ''' Fills the selection with every item index from 0 to Count-1; an empty layer gives an empty
    ''' selection. Unlike InverserSelection, it does not invalidate the map.
    ''' </summary>
    Public Sub SelectALL()
        SelectedIDs.Clear()
        For i As Integer = 0 To Me.Count - 1
            Me.mSelectedIDs.Add(i)
        Next
        CarteControl.onSelectionActivated()
    End Sub
    Public Sub InverserSelection()
        ' Complementaire receives the bounds 0 and Count-1 of the item indices, so the result
        ' stays within this layer's items.
        SelectedIDs = MyRowIDArray.Complementaire(SelectedIDs, 0, Me.Count - 1)
        CarteControl.SetMenuSelection(Me)
        CarteControl.P.Invalidate()
        CarteControl.onSelectionActivated()
    End Sub
    ''' <summary>
    ''' Writes the selected rows to a temporary table and shows it in the data tool window; returns
    ''' False when nothing is selected or no table could be built.
    ''' </summary>
    Public Function VisualiserDonneesSelection() As Boolean
        If mSelectedIDs.Count = 0 Then Exit Function

        Dim N As MyTable = Me.GetTableSelection()
        If N IsNot Nothing Then
            ToolWindowFactory.AfficherToolsDonnees(Me.CarteControl, N, Me)

            ' For a network layer with exactly one selected item, the profile dialog is opened on
            ' the first point's mOp, and on OK a clone of the edited source replaces it.
            If Me.TypeParent = Fonctions.TypeDeParent.Reseau AndAlso Me.SelectedIDs.Count = 1 Then
                Dim MR As MyReseau = Me.Item(Me.SelectedIDs(0))
                Dim Op As MyTriPointArray = MR.mPts(0).mOp
                Dim prof As New ProfilTrack(Me.CarteControl, Op)
                If prof.ShowDialog() = DialogResult.OK Then
                    MR.mPts(0).mOp = prof.mOpSource.Clone()
                End If

            End If
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Intervals"
#Region "Variables"
    Public Sub ClearVariables() Implements IAttributable.ClearVariables
        Me.Variables.Clear()
    End Sub
    Public Sub InitVariables(ByVal Vars As Selrazo.Parseur.MyVariables) Implements IAttributable.InitVariables
        Me.Variables.AddImport(Vars)
    End Sub
    ''' <summary>
    ''' Adds a column to the attribute table by rewriting the whole file, then reloads the layer's
    ''' variables from the rewritten table. It does nothing without a table.
    ''' </summary>
    Public Sub AddVariable(ByVal Var As Selrazo.Parseur.MyVariable) Implements IAttributable.AddVariable
        Dim TM As MyTable
        If TableSELRAZO Is Nothing Then Exit Sub
        Dim NewVars As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs

        NewVars.Add(Var)

        TM = New MyTable()
        TM.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
        TM.InitTab(NewVars)
        TM.mVariables = NewVars.Clone()

        Dim tb As String()
        ' Rows are 1-based, from 1 to N inclusive.
        For i As Integer = 1 To TableSELRAZO.N
            tb = TableSELRAZO.RecupLigneTexte(CInt(i))
            ' Each row text is stretched to one slot per variable, new one included; the added
            ' slot stays Nothing.
            ReDim Preserve tb(NewVars.Count - 1)
            NewVars.SetValues(tb)
            TM.RempliTab(NewVars, True)
        Next
        TM.RempliFin()
        TM.CloseTable()
        ' The source table is closed before File.Copy so its file can be overwritten.
        TableSELRAZO.CloseTable()
        System.IO.File.Copy(TM.Fichier, TableSELRAZO.Fichier, True)
        System.IO.File.Delete(TM.Fichier)

        TableSELRAZO.CloseTable()
        ' Fichier is assigned to itself so its setter runs again on the rewritten file.
        TableSELRAZO.Fichier = TableSELRAZO.Fichier


        ' The old variable list is disposed, then refilled from the table, which now includes the
        ' new variable.
        Me.Variables.Dispose()
        Me.Variables.AddImport(TableSELRAZO.VariablesAttributs)
    End Sub
    ''' <summary>
    ''' Renames only the layer's own copy of the variable; the table's file is not rewritten here.
    ''' Unknown names are ignored.
    ''' </summary>
    Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
        Dim I As Integer
        If TableSELRAZO Is Nothing Then Exit Sub
        TableSELRAZO.Fichier = TableSELRAZO.Fichier
        If Me.Variables.VariableExiste(OldVar) Then
            I = Me.Variables.IndiceVariable(OldVar)
            Me.Variables(I).Nom = NewVar
        End If
    End Sub
    ''' <summary>
    ''' Copies format, type, label and length from the table's definition of the variable into the
    ''' layer's copy, then redraws. It does nothing if the name is unknown on either side.
    ''' </summary>
    Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
        Dim MOldVar As Selrazo.Parseur.MyVariable
        Dim MVar As MyVariable
        If TableSELRAZO Is Nothing Then Exit Sub
        TableSELRAZO.Fichier = TableSELRAZO.Fichier
        If Me.Variables.VariableExiste(NomVar) Then
            MVar = Me.Variables.Variable(NomVar)

            Dim vars As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            MOldVar = vars.Variable(NomVar)
            If MOldVar Is Nothing Or MVar Is Nothing Then Exit Sub
            MVar.mFormat = MOldVar.mFormat
            MVar.mType = MOldVar.mType
            MVar.Label = MOldVar.Label
            MVar.Longueur = MOldVar.Longueur

            Me.ReDrawIA()

            Carte.RedrawBMPFinal()
            Carte.Invalidate()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets IDIndex from a variable name; it is ignored without a non-empty table or for an unknown
    ''' name.
    ''' </summary>
    Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
        Dim I As Integer
        If TableSELRAZO Is Nothing OrElse TableSELRAZO.N <= 0 Then Exit Sub
        If Me.Variables.VariableExiste(NomVar) Then
            I = Me.Variables.IndiceVariable(NomVar)
            Me.SetIDIndex(I)
        End If
    End Sub
    ''' <summary>
    ''' Makes NomVar the analysis variable. SetValeurIndex is called before the existence check, so
    ''' it receives whatever IndiceVariable returns even for an unknown name. Numeric variables are
    ''' classified here; variables of type C go through SetCategorieVar; any other type leaves only
    ''' the index changed.
    ''' </summary>
    Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
        Dim I As Integer
        I = Me.Variables.IndiceVariable(NomVar)

        Me.SetValeurIndex(I)

        If Not Me.Variables.VariableExiste(NomVar) Then Return

        'Si Var Numerique
        If Selrazo.Parseur.MyVariable.IsTypeNumeric(Me.Variables.Variable(NomVar).mType) Then
            Me.ValueType = Fonctions.TypeValeur.Numerique
            Me.Intervals.mLegends.Var = Me.Variables(I).Clone()
            Me.Intervals.mLegends.LabelValeur = Me.Intervals.mLegends.Var.Label

            Me.Intervals.mLegends.oIL = Me

            ' Existing classes are kept and fed the new value vector; a layer with no classes gets
            ' default classes from the bounds named "Q6".
            If Intervals.Count > 0 Then
                Me.Intervals.ChangeTableau(Me.GetVecteurValeur)
            Else
                Me.CreeClasseQuartilesSansRedraw("Q6")
            End If

            ' Parent type decides first: flux uses arrows, network uses borders, point uses
            ' bullets. Only other layers follow TypeDeSchema, with colours as the fallback. For
            ' example, a polygon layer whose TypeDeSchema is Bordures opens the border schema.
            If Me.TypeParent = Fonctions.TypeDeParent.Flux Then
                Me.Intervals.IsSymbole = False
                Me.OuvreSchemaFleche(Me.SchemaDeFleches, Redessine, False)
            ElseIf Me.TypeParent = Fonctions.TypeDeParent.Reseau Then
                Me.Intervals.IsSymbole = False
                Me.OuvreSchemaBordure(Me.SchemaDeBordures, Redessine, False)
            ElseIf Me.TypeParent = Fonctions.TypeDeParent.Point Then
                Me.Intervals.IsSymbole = True
                Me.OuvreSchemaPuce(Me.SchemaDePuces, Redessine, False)
            ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Puces Then
                Me.Intervals.IsSymbole = True
                Me.OuvreSchemaPuce(Me.SchemaDePuces, Redessine, False)
            ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Bordures Then
                Me.Intervals.IsSymbole = False
                Me.OuvreSchemaBordure(Me.SchemaDeBordures, Redessine, False)
            Else
                Me.Intervals.IsSymbole = False
                Me.OuvreSchemaCouleur(Me.SchemaDeCouleurs, Redessine, False)
            End If
            ' Point, item and path data are opened only once, on the first variable set while
            ' IsOpenPTS is False.
            If Me.IsOpenPTS = False Then
                Me.OpenPTS()
                Me.OpenPTSItems()
                Me.OpenPaths()
            End If
        ElseIf Me.Variables.Variable(NomVar).mType = Selrazo.Parseur.MyVariable.TypeDeVariable.C Then
            Me.SetCategorieVar(NomVar, Redessine, IsMessage)
        End If
    End Sub
    ''' <summary>
    ''' Makes NomVar a categorical analysis variable. It replaces Intervals with a new MyIntervals
    ''' built from the variable's values, then chooses the schema with the same parent-type rules as
    ''' SetValeurVar.
    ''' </summary>
    Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar

        Dim I As Integer
        I = Me.Variables.IndiceVariable(NomVar)

        Me.SetCategorieIndex(I)

        If Not Me.Variables.VariableExiste(NomVar) Then Exit Sub

        Me.ValueType = Fonctions.TypeValeur.Categorielle
        Intervals.Clear()
        Intervals = New MyIntervals(Me, NomVar, IsMessage)

        Me.Intervals.mLegends.Var = Me.Variables(I).Clone()
        Me.Intervals.mLegends.LabelValeur = Me.Intervals.mLegends.Var.Label

        If Me.TypeParent = Fonctions.TypeDeParent.Flux Then
            Me.Intervals.IsSymbole = False
            Me.OuvreSchemaFleche(Me.SchemaDeFleches, Redessine, False)
        ElseIf Me.TypeParent = Fonctions.TypeDeParent.Reseau Then
            Me.Intervals.IsSymbole = False
            Me.OuvreSchemaBordure(Me.SchemaDeBordures, Redessine, False)
        ElseIf Me.TypeParent = Fonctions.TypeDeParent.Point Then
            Me.Intervals.IsSymbole = True
            Me.OuvreSchemaPuce(Me.SchemaDePuces, Redessine, False)
        ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Puces Then
            Me.Intervals.IsSymbole = True
            Me.OuvreSchemaPuce(Me.SchemaDePuces, Redessine, False)
        ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Bordures Then
            Me.Intervals.IsSymbole = False
            Me.OuvreSchemaBordure(Me.SchemaDeBordures, Redessine, False)
        Else
            Me.Intervals.IsSymbole = False
            Me.OuvreSchemaCouleur(Me.SchemaDeCouleurs, Redessine, False)
        End If
        If Me.IsOpenPTS = False Then
            Me.OpenPTS()
            Me.OpenPTSItems()
            Me.OpenPaths()
        End If

    End Sub
    ''' <summary>
    ''' Keeps ValeurIndex and IDIndex consistent when a variable is deleted. The name must still be
    ''' in Variables when this runs, since its index is looked up by name. Example: ValeurIndex 4
    ''' and deleted index 2 gives 3; deleted index 4 gives -1 and clears the values; deleted index 6
    ''' leaves 4.
    ''' </summary>
    Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
        Dim I As Integer

        If Me.ValeurIndex > -1 Then
            I = Me.Variables.IndiceVariable(NomVar)
            If I = Me.ValeurIndex Then
                Me.ValeurIndex = -1
                Me.ClearValeurs(Redessine)
            ElseIf I < Me.ValeurIndex Then
                Me.ValeurIndex -= 1
            End If
        End If
        If Me.IDIndex > -1 Then
            I = Me.Variables.IndiceVariable(NomVar)
            If I = Me.IDIndex Then
                Me.IDIndex = -1
            ElseIf I < Me.IDIndex Then
                Me.IDIndex -= 1
            End If
        End If

    End Sub
    ''' <summary>
    ''' Detaches the layer's four legend and graph calques from the dock manager, then drops each of
    ''' its bitmaps that the map still lists.
    ''' </summary>
    Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
        Dim a As Selrazo.Config.MyStringArray = Me.GetListeCalques()


        Me.Carte.mDockManager.Remove(Me.Intervals.mLegends.Calque)
        Me.Carte.mDockManager.Remove(Me.Intervals.mGraphLegend.Calque)
        Me.Carte.mDockManager.Remove(Me.Graphs.Legend.Calque)
        Me.Carte.mDockManager.Remove(Me.Graphs.GraphLegend.Calque)


        For i As Integer = 0 To a.Count - 1
            If Me.Carte.ListeBMP.Contains(a(i)) Then _
            Me.Carte.ListeBMP.Remove(a(i))
        Next
    End Sub

    Public Function SetOpacite() As Boolean Implements IAttributable.SetOpacite
        Dim SC As New Selrazo.Carte.Formes.Proprietes.SetOpacite(Me)
        If SC.ShowDialog() = DialogResult.OK Then
            ' The dialog's numeric value is converted with CInt, so fractional values are rounded.
            Me.Opacite = CInt(SC.Opacite.Value)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the layer's visibility to each of its bitmaps that the map lists. RedrawChanged is
    ''' turned off around the Visible change and back on after it, and a single redraw happens at
    ''' the end only when Redraw is True.
    ''' </summary>
    Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
        Dim NC As String
        Dim m As Selrazo.Config.MyStringArray

        NC = Me.NomCouche.ToUpper
        m = Me.GetListeCalques

        For i As Integer = 0 To m.Count - 1
            If Me.Carte.ListeBMP.Contains(m(i)) Then
                Me.Carte.ListeBMP.Item(m(i)).RedrawChanged = False
                Me.Carte.ListeBMP.Item(m(i)).Visible = Me.IsCoucheVisible(Redraw)
                Me.Carte.ListeBMP.Item(m(i)).RedrawChanged = True
            End If
        Next


        If Redraw Then
            Carte.RedrawBMPFinal()
            Carte.Invalidate()
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Linear search on Identifiant; returns the first matching index, or -1 when no item matches.
    ''' </summary>
    Public Function GetIndexItem(ByVal ID As String) As Integer Implements IAttributable.GetIndexItem
        For i As Integer = 0 To Me.Count - 1
            If CType(Me.Item(i), ICoucheItemMSH).Identifiant = ID Then Return i
        Next
        Return -1
    End Function

#Region "ExportShp"
    ''' <summary>
    ''' Asks for another analysis variable of the layer (dialog MMTChangeValeur); the choice is
    ''' passed to the map control's onChangeValeur.
    ''' </summary>
    Public Sub ChangerDeVariableDAnalyse()
        Dim CC As CartesControl = CarteControl
        If CC Is Nothing Then Exit Sub
        Dim F As New Global.SELRAZO.Carte.Formes.Discretisation.MMTChangeValeur(CC, Me)
        AddHandler F.ChangeValeur, AddressOf CC.onChangeValeur
        F.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks for a file name with the save dialog and, on OK, saves the current selection under it.
    ''' </summary>
    Public Sub SauverMSHSelection()
        Dim Filtre As String = LANGMESSAGES.GetStringByNumber("Filtre.2")

        Dim Form As New SaveFile()
        Dim resultat As DialogResult
        Form.Filter = Filtre
        Form.IsValideNameCouche = True
        resultat = Form.ShowDialog()
        If resultat = DialogResult.OK Then
            Me.SauverMSHSelection(Form.FileName)
        End If
    End Sub
    Public Sub SauverMSHSelection(ByVal Pref As String)
        ' Only .SELRAZO and .MSH (any case) are stripped, leaving the prefix. Other names pass
        ' through unchanged.
        If Pref.ToUpper.EndsWith(".SELRAZO") Or Pref.ToUpper.EndsWith(".MSH") Then
            Pref = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Pref)
        End If
        SauverMSHSelection(Pref, Me.mSelectedIDs)
    End Sub
    ''' <summary>
    ''' Copies the selected rows into a new temporary table. Rows numbered above N are skipped. It
    ''' returns Nothing without a table or when the selection maps to no rows.
    ''' </summary>
    Public Function GetTableSelection() As MyTable
        If TableSELRAZO Is Nothing Then Return Nothing

        Dim ArrayIDsSelection As MyRowIDArray
        Dim FichierSortie As MyTable

        ArrayIDsSelection = Me.GetArrayFichierIndexSelection()
        If ArrayIDsSelection.Count <= 0 Then Return Nothing

        Dim Fichier As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_DonneesSelection", "selrazo")
        FichierSortie = New MyTable()
        FichierSortie.NouveauFichier = Fichier
        FichierSortie.InitTab(TableSELRAZO.VariablesAttributs)


        Dim v As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
        ' With matching encodings, raw row bytes are copied unchanged; otherwise each row goes
        ' through its text values so it is re-encoded on write.
        If TableSELRAZO.EncodeIN.Equals(FichierSortie.EncodeOUT) Then
            For i As Integer = 0 To ArrayIDsSelection.Count - 1
                If ArrayIDsSelection.Item(i) <= TableSELRAZO.N Then
                    Dim l As Byte() = TableSELRAZO.RecupLigne(CInt(ArrayIDsSelection.Item(i)))
                    FichierSortie.RempliBrut(l)
                End If
            Next
        Else
            For i As Integer = 0 To ArrayIDsSelection.Count - 1
                If ArrayIDsSelection.Item(i) <= TableSELRAZO.N Then
                    Dim l As String() = TableSELRAZO.RecupLigneTexte(CInt(ArrayIDsSelection.Item(i)))
                    v.SetValues(l)
                    FichierSortie.RempliTab(v, True)
                End If
            Next
        End If

        FichierSortie.RempliFin()
        ' The layer's table is released once read, so that its file can be written over (line editor, data window).
        TableSELRAZO.CloseTable()

        Return FichierSortie
    End Function
    ''' <summary>
    ''' Translates selected item indices into file row positions through IndexPostionDansFichier.
    ''' For example, selected items {0, 2} stored at rows 5 and 9 give {5, 9}. It is empty when
    ''' nothing is selected or there is no table.
    ''' </summary>
    Friend Function GetArrayFichierIndexSelection() As MyRowIDArray
        Dim Res As New MyRowIDArray
        If Me.mSelectedIDs.Count <= 0 Then Return Res

        If TableSELRAZO Is Nothing Then Return Res


        For i As Integer = 0 To Me.mSelectedIDs.Count - 1
            Res.Add(Me.Item(Me.mSelectedIDs(i)).IndexPostionDansFichier)
        Next

        Return Res
    End Function
    ''' <summary>
    ''' Shows the dialog for changing the selected rows' values; returns True only on OK.
    ''' </summary>
    Public Function AffecterValeurSelection() As Boolean
        If TableSELRAZO Is Nothing Then Return False

        Dim SelVar As New MySelectedIDsChange(Me)
        If SelVar.ShowDialog() = DialogResult.OK Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Gives every selected item the category typed in the dialog, optionally marked missing, and
    ''' turns the layer into a categorical analysis.
    ''' </summary>
    Friend Sub AffecterValeurCategorielleSelection()
        Dim ArrayIDsSelection As MyRowIDArray
        ArrayIDsSelection = GetArrayFichierIndexSelection()
        If ArrayIDsSelection.Count <= 0 Then Exit Sub

        Dim SelVar As New Formes.Variables.ValeurCategorielle
        If SelVar.ShowDialog() = DialogResult.OK Then
            ' A numeric analysis, or one tied to a table variable, is dropped first (intervals,
            ' legends, ValeurIndex set to -1), so the hand-entered categories do not mix with
            ' classes from a variable.
            If Me.ValueType = Fonctions.TypeValeur.Numerique Or Me.ValeurIndex > -1 Then
                Me.Intervals.Clear()
                Me.Intervals.mLegends.Clear()
                Me.ValeurIndex = -1
            End If

            Me.ValueType = Fonctions.TypeValeur.Categorielle
            For i As Integer = 0 To ArrayIDsSelection.Count - 1
                ' Selection entries are file positions, so items are found with
                ' ItemByPositionDansFichier rather than by list index.
                Me.ItemByPositionDansFichier(CInt(CStr(ArrayIDsSelection(i)))).SetCategorie(SelVar.Libelle.Text, SelVar.IsMissing.Checked)
            Next

            Dim Interval As New MyInterval
            Interval.Categorie = SelVar.Libelle.Text
            Me.Intervals.AddCategorie(Interval)

            ' Walks backwards so Remove(i) does not shift intervals not yet checked; categories no
            ' item still uses are dropped.
            For i As Integer = Me.Intervals.Count - 1 To 0 Step -1
                If CategorieExiste(Me.Intervals.Item(i).Categorie) = False Then
                    Me.Intervals.Remove(i)
                End If
            Next

            Me.OuvreSchemaCouleur(Me.SchemaDeCouleurs, False, False)

            Me.AppliquerCategoriesSansRedraw()
            CarteControl.P.Cursor = Cursors.WaitCursor

            ReDrawIA()
            Carte.RedrawBMPFinal()
            CarteControl.P.Invalidate()
            CarteControl.P.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Categories are gathered by file row through ItemByPositionDansFichier and written by file
    ''' row i as liste(i-1). Rows with no item or no category write "".
    ''' </summary>
    Friend Sub EnregistrerValeursCategorielles(ByVal VarName As String)
        ' Writes the items' categories into a new C column named VarName. It does nothing unless
        ' the layer is categorical and has a table.
        If Me.ValueType <> Fonctions.TypeValeur.Categorielle Then Return
        If Me.TableSELRAZO Is Nothing Then Return

        Dim liste As New ArrayList
        Dim MaxLen As Integer = 0
        For i As Integer = 1 To TableSELRAZO.N
            Dim t As MyCoucheItemFactory = Me.ItemByPositionDansFichier(i)
            If t IsNot Nothing Then
                If t.Categorie.Length > 0 Then
                    Dim Value As String
                    Value = t.Categorie
                    liste.Add(Value)
                    ' MaxLen becomes the width of the new column, so the longest category fits;
                    ' with no categories it stays 0.
                    If MaxLen < Value.Length Then MaxLen = Value.Length
                Else
                    liste.Add("")
                End If
            Else
                liste.Add("")
            End If
        Next

        Dim fV As Selrazo.Parseur.MyVariables
        Dim ipos As Integer


        fV = Me.TableSELRAZO.VariablesAttributs
        ' The new variable is appended, so ipos is the last index of the row.
        fV.Add(VarName, Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", MaxLen)
        ipos = fV.IndiceVariable(VarName)

        Dim Fichier As String
        Dim F As MyTable

        Fichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
        F = New MyTable()
        F.NouveauFichier = Fichier
        F.InitTab(fV)

        Dim tb As String()
        For i As Integer = 1 To TableSELRAZO.N
            tb = Me.TableSELRAZO.RecupLigneTexte(CInt(i))
            ' ReDim Preserve with upper bound tb.Length adds exactly one slot. A 5-field row
            ' becomes 6 slots, and the new value goes to index 5.
            ReDim Preserve tb(tb.Length)
            tb(ipos) = liste(i - 1)
            fV.SetValues(tb)
            F.RempliTab(fV, True)
        Next
        F.RempliFin()
        F.CloseTable()

        TableSELRAZO.CloseTable()
        System.IO.File.Copy(Fichier, Me.TableSELRAZO.Fichier, True)
        System.IO.File.Delete(Fichier)

        TableSELRAZO.Fichier = TableSELRAZO.Fichier

        ' The layer's variables are reloaded and the new column becomes the analysis variable,
        ' then data binding and the data view are refreshed from the rewritten file.
        Me.Variables.AddImport(Me.TableSELRAZO.VariablesAttributs)
        Me.SetValeurIndex(ipos)
        CarteControl.DataBind(False)
        CarteControl.mDC.OuvreDonnees(Me.TableSELRAZO.Fichier)
    End Sub
    ''' <summary>
    ''' Dialog-driven version: the categories go either into a new variable (mV) or into an existing
    ''' one chosen in ListVar. Nothing happens without a categorical analysis with at least one
    ''' interval and a table.
    ''' </summary>
    Friend Sub EnregistrerValeursCategorielles()
        If Me.ValueType <> Fonctions.TypeValeur.Categorielle OrElse Me.Intervals.Count <= 0 OrElse TableSELRAZO Is Nothing Then Return

        Dim liste As New ArrayList
        Dim MaxLen As Integer = 0

        Dim t As MyCoucheItemFactory
        Dim SV As String
        For i As Integer = 1 To TableSELRAZO.N
            t = Me.ItemByPositionDansFichier(i)
            If t IsNot Nothing Then
                If t.Categorie.Length > 0 Then
                    SV = t.Categorie
                    liste.Add(SV)
                    If MaxLen < SV.Length Then MaxLen = SV.Length
                Else
                    liste.Add("")
                End If
            Else
                liste.Add("")
            End If
        Next

        Dim FV As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
        Dim MMTEV As New MMTEnregistrerValeursCategorielles(FV)
        If MMTEV.ShowDialog() = DialogResult.OK Then
            Dim NewVar As Boolean
            Dim VarName As String
            NewVar = False
            If MMTEV.mV IsNot Nothing Then
                FV.Add(MMTEV.mV)
                VarName = MMTEV.mV.Nom
                NewVar = True
            Else
                VarName = MMTEV.ListVar.Text
            End If
            Dim ipos As Integer
            ipos = FV.IndiceVariable(VarName)

            Dim tb As String()
            Dim Fichier As String
            Dim F As MyTable

            Fichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
            F = New MyTable()
            F.NouveauFichier = Fichier
            F.InitTab(FV)

            For i As Integer = 1 To TableSELRAZO.N
                tb = TableSELRAZO.RecupLigneTexte(CInt(i))
                ' Only a new variable needs the extra slot; an existing one already has its place
                ' at ipos.
                If NewVar Then
                    ReDim Preserve tb(tb.Length)
                End If
                ' With RTout checked, every row is overwritten, blanks included; otherwise rows
                ' with no category keep their current value.
                If MMTEV.RTout.Checked Then
                    tb(ipos) = CType(liste(i - 1), String)
                ElseIf liste(i - 1) <> "" Then
                    tb(ipos) = CType(liste(i - 1), String)
                End If
                FV.SetValues(tb)
                F.RempliTab(FV, True)

            Next
            F.RempliFin()
            F.CloseTable()

            TableSELRAZO.CloseTable()
            System.IO.File.Copy(Fichier, TableSELRAZO.Fichier, True)
            System.IO.File.Delete(Fichier)

            TableSELRAZO.Fichier = TableSELRAZO.Fichier
            ' Variables are reloaded only when a column was added; renaming or retyping is not
            ' involved here.
            If NewVar Then
                Me.Variables.AddImport(TableSELRAZO.VariablesAttributs)
            End If
            Me.SetValeurIndex(ipos)
            CarteControl.DataBind(False)
            CarteControl.mDC.OuvreDonnees(TableSELRAZO.Fichier)
        End If
    End Sub

#End Region

#Region "ISCoucheMSH"
    Public Property Legendable() As Boolean
        Get
            Return mLengendable
        End Get
        Set(ByVal value As Boolean)
            mLengendable = value
        End Set
    End Property
    ''' <summary>
    ''' Each To* property returns this layer cast to the subclass named by TypeParent, or Nothing
    ''' for any other parent type.
    ''' </summary>
    Public ReadOnly Property ToVilles() As Couches.MyVilles
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Point Then
                Return CType(Me, MyVilles)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ToReseaux() As Couches.MyReseaux
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Reseau Then
                Return CType(Me, MyReseaux)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ToPolygones() As Couches.MyPolygones
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Polygone Then
                Return CType(Me, MyPolygones)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ToCercles() As Couches.MyCercles
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Cercle Then
                Return CType(Me, MyCercles)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ToFlux() As Couches.MyFlux
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Flux Then
                Return CType(Me, MyFlux)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ToCartes() As MyCartes
        Get
            If Me.TypeParent = Fonctions.TypeDeParent.Carte Then
                Return CType(Me, MyCartes)
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The getter swallows any exception, so an out-of-range index returns Nothing instead of
    ''' throwing; the setter has no such guard.
    ''' </summary>
    Default Public Shadows Property Item(ByVal Index As Integer) As MyCoucheItemFactory
        Get
            Try
                Return MyBase.Item(Index)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As MyCoucheItemFactory)
            MyBase.Item(Index) = Value
        End Set
    End Property

End Class

End Namespace
