' Routes the map control's analysis, export, search and settings commands to the loaded map
' (mCarte) or to the layer factory returned by GetCoucheFactorySelected, and warns through
' LANGMESSAGES when either is missing. The area, perimeter and elevation commands build a
' Hashtable keyed by the layer's identifier column. They then rewrite the whole attribute table
' through a temporary file, copy that file back over the original, reload it and rebind the data.
' Mode switches only set mMode, the Fonctions settings and the cursor. SaveParametresParDefaut
' copies the current layout into CONFIG and saves it.
Imports Selrazo.Carte.Base.Divers

Imports Selrazo.Utilities
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Graph
Imports Selrazo.Geocodage
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.IO

Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches
Imports Selrazo.Parseur
Imports Selrazo.Data

Imports Selrazo.Carte.Base

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Chargement"

#Region "Nombre d'objets entre deux objets"
    ''' <summary>
    ''' Counts the entries of T that are strictly smaller than i. For example, T = {2, 5, 9} with i
    ''' = 6 gives 2, an entry equal to i is not counted, and an empty array gives 0. Each comparison
    ''' is late bound on Object.
    ''' </summary>
    Private Function GetNbDecale(ByVal T() As Object, ByVal i As Integer) As Integer
        Dim n As Integer = 0
        For k = 0 To T.Length - 1
            If i > T(k) Then
                n += 1
            End If
        Next
        Return n
    End Function
#End Region

#Region "Exports IMG/WLD"

    ''' <summary>
    ''' Asks for a save path through the file dialog and returns it without its extension, or
    ''' Nothing when the dialog is not confirmed; the caller uses the result as the prefix for its
    ''' exported files.
    ''' </summary>
    Friend Function GetPrefixMSH() As String
        Dim ofile As New SaveFile()
        ofile.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        ofile.IsValideNameCouche = True
        Dim dr As DialogResult = ofile.ShowDialog()
        If dr = DialogResult.OK Then
            Dim PrefixMSH As String = ofile.FileNameWithoutExtension
            ' The map table is copied beside the chosen prefix as "<prefix>.selrazo", overwriting
            ' any existing file. The copy is skipped when that path is already the table's own
            ' file, compared case-insensitively, since a file cannot be copied onto itself.
            If mCarte.TableSELRAZO IsNot Nothing Then
                If (PrefixMSH.ToLower & ".selrazo") <> mCarte.TableSELRAZO.Fichier.ToLower Then
                    File.Copy(mCarte.TableSELRAZO.Fichier, PrefixMSH & ".selrazo", True)
                End If
            End If
            Return PrefixMSH
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Dessin des Encarts"
    ''' <summary>
    ''' The result is Nothing on both paths. With a map loaded, this opens a non-modal window on the
    ''' map's inset collection mEncart.
    ''' </summary>
    Public Function DessinEncarts()
        If mCarte Is Nothing Then Return Nothing
        Dim DEncarts As New Formes.Dessin.Duplication.DessinEncarts(AppliForm, mCarte.mEncart)
        DEncarts.Show()
    End Function

#End Region
#End Region


#Region "Chargement Valeurs d'analyse"

    ''' <summary>
    ''' Does nothing when no map is loaded or no layer is selected; otherwise the selected factory
    ''' performs the change itself.
    ''' </summary>
    Public Sub ChangerDeVariableDAnalyse()
        If mCarte Is Nothing Then Exit Sub
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            fTa.ChangerDeVariableDAnalyse()
        End If
    End Sub


#Region "Tables"
    ''' <summary>
    ''' Shows warning "Carte.64" both when no map is loaded and when no layer is selected. Otherwise
    ''' it opens the DonneesImport dialog modally, passing this control with an empty string and
    ''' False.
    ''' </summary>
    Public Sub OuvreValeur(ByVal Redessine As Boolean)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        Dim mIFAbout As Formes.Variables.DonneesImport
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            mIFAbout = New Formes.Variables.DonneesImport(Me, "", False)
            mIFAbout.ShowDialog()
        Else
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Hands Path to the selected factory with the fixed arguments -1 and False; warns "Carte.64"
    ''' when there is no map or no selected layer.
    ''' </summary>
    Public Sub OuvreValeurFonction(ByVal Path As String, ByVal Redessine As Boolean)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        fTa.OuvreValeurFonction(Path, -1, False)
    End Sub

#End Region


#Region "Ajout d'une variable contenant l'aire ou les distances autour des polygônes ou polylignes de coucehs GEO"
    ''' <summary>
    ''' Requires a selected layer with an identifier column (IDIndex &gt; -1) and an attribute
    ''' table. A missing identifier column shows "Carte.47", while a missing table or selection
    ''' returns silently.
    ''' </summary>
    Public Sub AjouteVariableAires()
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim dAires As Hashtable
        If fTa IsNot Nothing Then
            If fTa.IDIndex > -1 Then
                If fTa.TableSELRAZO IsNot Nothing Then
                    Dim ChoixProj As New Formes.Transformations.ChoixProj(mCarte.Projection)
                    Dim Pr As Parseur.GeoProjections.IProjection
                    ' When the projection dialog is not confirmed, Pr stays Nothing and is passed
                    ' as is to the computation below.
                    If ChoixProj.ShowDialog() = DialogResult.OK Then
                        Pr = ChoixProj.mPr
                    End If

                    ' The Hashtable maps identifier values to areas computed between the map
                    ' projection and Pr; AjouteVariableSurface then writes them into a column
                    ' named "AIRE".
                    dAires = Base.MyIntersection.GetAreas(fTa, mCarte.Projection, Pr)
                    Me.AjouteVariableSurface("AIRE", "Aire des polygônes", dAires, fTa.IDIndex, fTa.TableSELRAZO)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.47")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as AjouteVariableAires, but the values come from GetPerimetres and are stored in
    ''' the column "PERIMETRE".
    ''' </summary>
    Public Sub AjouteVariablePerimetres()
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim dAires As Hashtable
        If fTa IsNot Nothing Then
            If fTa.IDIndex > -1 Then
                If fTa.TableSELRAZO IsNot Nothing Then
                    Dim ChoixProj As New Formes.Transformations.ChoixProj(mCarte.Projection)
                    Dim Pr As Parseur.GeoProjections.IProjection
                    If ChoixProj.ShowDialog() = DialogResult.OK Then
                        Pr = ChoixProj.mPr
                    End If

                    dAires = Base.MyIntersection.GetPerimetres(fTa, mCarte.Projection, Pr)
                    Me.AjouteVariableSurface("PERIMETRE", "Périmetre des polygônes", dAires, fTa.IDIndex, fTa.TableSELRAZO)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.47")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guards and projection choice as AjouteVariableAires; the per-identifier results go to
    ''' AjouteVariableDeniveles, which fills two columns instead of one.
    ''' </summary>
    Public Sub AjouteVariableDeniveles()
        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim dez As Hashtable
        If fTa IsNot Nothing Then
            If fTa.IDIndex > -1 Then
                If fTa.TableSELRAZO IsNot Nothing Then
                    Dim ChoixProj As New Formes.Transformations.ChoixProj(mCarte.Projection)
                    Dim Pr As Parseur.GeoProjections.IProjection
                    If ChoixProj.ShowDialog() = DialogResult.OK Then
                        Pr = ChoixProj.mPr
                    End If

                    dez = Base.MyIntersection.GetDeniveles(fTa, mCarte.Projection, Pr)
                    Me.AjouteVariableDeniveles(dez, fTa.IDIndex, fTa.TableSELRAZO)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.47")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes every row of oTa into a new temporary table, with column NomVar set from di by
    ''' identifier. Rows whose identifier is not in di keep the value they already had in that
    ''' column, or none if the column is new. The temporary file then replaces the original.
    ''' </summary>
    Private Sub AjouteVariableSurface(ByVal NomVar As String, ByVal Label As String, ByVal di As Hashtable, ByVal IDIndex As Integer, ByVal oTa As MyTable)

        ' The temporary file is a free name in the configured TEMP folder with prefix "_temp" and
        ' extension "selrazo"; it is deleted at the end.
        Dim TempFile As String = Config.Fonctions.GetFreeFile(Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")

        Dim TbN As New MyTable
        TbN.NouveauFichier = TempFile


        Dim V As MyVariables = oTa.VariablesAttributs
        ' The column is added only when missing, so running the command again overwrites the
        ' existing column instead of adding a duplicate.
        If V.IsNouvelleVariable(NomVar) Then
            V.Add(NomVar, Selrazo.Parseur.MyVariable.TypeDeVariable.Numeric, "# ##0", Label)
        End If
        Dim indVar As Integer = V.IndiceVariable(NomVar)

        ' The new table is initialised after the column is added so that its schema includes it.
        TbN.InitTab(V)

        Dim T() As String
        Dim VAir As Double
        ' Rows are numbered from 1 to N.
        For i = 1 To oTa.N
            T = oTa.RecupLigneTexte(i)

            ' Rows read from the file have one field per old column, so the array is grown to
            ' reach the new index. For example, 4 old columns plus "AIRE" give V.Count 5, and T is
            ' extended from indices 0..3 to 0..4.
            If V.Count > T.Length Then ReDim Preserve T(V.Count - 1)

            If di.Contains(T(IDIndex)) Then
                VAir = di(T(IDIndex))
                ' The Double is converted to text on assignment, using the current culture's
                ' number format.
                T(indVar) = VAir
            End If
            ' SetValues loads the row into the variables, then RempliTab appends them to the
            ' temporary table.
            V.SetValues(T)
            TbN.RempliTab(V, True)
        Next
        ' Both tables are closed here, the source and then the new one, before the temporary file
        ' is copied over the source.
        oTa.CloseTable()
        TbN.RempliFin()

        ' After the copy, the data view is reloaded from the original path and the bindings are
        ' refreshed; the temporary file is removed only after that.
        Me.onCopieFicSansDecomp(TempFile, oTa.Fichier, "")
        Me.onAfficheDonnees(Me, oTa.Fichier)

        Me.DCBind() : Me.DataBind(False)
        System.IO.File.Delete(TempFile)
    End Sub

    ''' <summary>
    ''' Same rewrite as AjouteVariableSurface, but each value in di is a MyTriPoint and fills two
    ''' columns, "DENIVELE_PLUS" and "DENIVELE_MOINS".
    ''' </summary>
    Private Sub AjouteVariableDeniveles(ByVal di As Hashtable, ByVal IDIndex As Integer, ByVal oTa As MyTable)

        Dim TempFile As String = Config.Fonctions.GetFreeFile(Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")

        Dim TbN As New MyTable
        TbN.NouveauFichier = TempFile

        Dim NomVarP As String, NomVarM As String = ""
        Dim V As MyVariables = oTa.VariablesAttributs
        NomVarP = "DENIVELE_PLUS"
        If V.IsNouvelleVariable(NomVarP) Then
            V.Add(NomVarP, Selrazo.Parseur.MyVariable.TypeDeVariable.Numeric, "# ##0", "Dénivelé +")
        End If
        Dim indVarP As Integer = V.IndiceVariable(NomVarP)

        NomVarM = "DENIVELE_MOINS"
        If V.IsNouvelleVariable(NomVarM) Then
            V.Add(NomVarM, Selrazo.Parseur.MyVariable.TypeDeVariable.Numeric, "# ##0", "Dénivelé -")
        End If
        Dim indVarM As Integer = V.IndiceVariable(NomVarM)

        TbN.InitTab(V)

        Dim T() As String
        Dim tri As MyTriPoint
        For i = 1 To oTa.N
            T = oTa.RecupLigneTexte(i)

            If V.Count > T.Length Then ReDim Preserve T(V.Count - 1)

            If di.Contains(T(IDIndex)) Then
                tri = di(T(IDIndex))
                ' X of the point goes to the positive-change column and Y to the negative-change
                ' column.
                T(indVarP) = tri.X
                T(indVarM) = tri.Y
            End If
            V.SetValues(T)
            TbN.RempliTab(V, True)
        Next
        oTa.CloseTable()
        TbN.RempliFin()

        Me.onCopieFicSansDecomp(TempFile, oTa.Fichier, "")
        Me.onAfficheDonnees(Me, oTa.Fichier)

        Me.DCBind() : Me.DataBind(False)
        System.IO.File.Delete(TempFile)
    End Sub
#End Region

    ''' <summary>
    ''' Clears the selected layer's values with False, while ReInitValues calls the same method with
    ''' True.
    ''' </summary>
    Public Function ReInitCouche()
        If mCarte Is Nothing Then Exit Function

        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            fTa.ClearValeurs(False)
        End If
    End Function


    ''' <summary>
    ''' Warns "Carte.64" without a map; otherwise the selected factory builds the quartile classes.
    ''' </summary>
    Public Function CreeClasseQuartiles()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Function
        End If


        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            fTa.SetClasseQuartile()
        End If

    End Function

    ''' <summary>
    ''' Stops before any diagram is set when IsExpire reports expiry; the diagram type T is passed
    ''' unchanged to the selected layer.
    ''' </summary>
    Public Sub Analyse(ByVal T As Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If

        If Me.IsExpire(False) Then Exit Sub

        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            fTa.SetDiagrammes(T)
        End If
    End Sub

    ''' <summary>
    ''' Warns "Carte.49" without a map and returns silently for a map with no layers. On OK it
    ''' reports the chosen output file, and it closes the dialog in every case.
    ''' </summary>
    Public Function DistancesZonesPoints()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.49")
            Exit Function
        End If
        If mCarte.Count = 0 Then Exit Function
        Dim DM As Formes.Distances.DistanceMatrice = New Formes.Distances.DistanceMatrice(mCarte)
        If DM.ShowDialog = DialogResult.OK Then
            LANGMESSAGES.GetAvertissement("Carte.48", "FICHIER", DM.Fichier.Text)
        End If
        DM.Close()
    End Function


#Region "Recherche d'Adresse"

    ''' <summary>
    ''' Set to True by RechercherAdresses once its window is shown.
    ''' </summary>
    Public Property IsVisibleAdresses() As Boolean
        Get
            Return mIsVisibleAdresses
        End Get
        Set(ByVal value As Boolean)
            mIsVisibleAdresses = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by RechercherDistanceAdresses once its window is shown.
    ''' </summary>
    Public Property IsVisibleDistanceAdresses() As Boolean
        Get
            Return mIsVisibleDistanceAdresses
        End Get
        Set(ByVal value As Boolean)
            mIsVisibleDistanceAdresses = value
        End Set
    End Property

#Region "Geocodage"

    ''' <summary>
    ''' Creates the address-search window only once and keeps it in DAdresses; later calls only make
    ''' a hidden window visible again. Without a connection it shows "Carte.13". The map panel is
    ''' repainted in both cases.
    ''' </summary>
    Public Sub RechercherAdresses()
        If Config.MyTelechargement.IsConnected Then
            If DAdresses Is Nothing Then
                DAdresses = New Formes.Geocodage.RechercheAdresse(AppliForm, Me)
                DAdresses.Show()
            Else
                If Not DAdresses.Visible Then DAdresses.Visible = True
            End If
            mIsVisibleAdresses = True
        Else
            LANGMESSAGES.GetAvertissement("Carte.13")
        End If
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Same single-instance pattern as RechercherAdresses, using DDistanceAdresses and its own
    ''' visibility flag.
    ''' </summary>
    Public Sub RechercherDistanceAdresses()
        If Config.MyTelechargement.IsConnected Then
            If DDistanceAdresses Is Nothing Then
                DDistanceAdresses = New Formes.Geocodage.RechercheDistanceAdresse(AppliForm, Me)
                DDistanceAdresses.Show()
            Else
                If Not DDistanceAdresses.Visible Then DDistanceAdresses.Visible = True
            End If
            mIsVisibleDistanceAdresses = True
        Else
            LANGMESSAGES.GetAvertissement("Carte.13")
        End If
        P.Invalidate()
    End Sub

#End Region


#End Region


#End Region

#Region "Configurations"

    ''' <summary>
    ''' Toggles hover drawing and returns the new state.
    ''' </summary>
    Public Function DrawOnSurvolActiverDesactiver() As Boolean
        IsDrawOnSurvol = Not IsDrawOnSurvol
        Return IsDrawOnSurvol
    End Function


    ''' <summary>
    ''' Starts the selected layer's data search with both flags False; does nothing when no layer is
    ''' selected.
    ''' </summary>
    Public Sub RechercheDonnees()
        Dim mFTA As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If mFTA IsNot Nothing Then mFTA.Where(False, False)
    End Sub

#Region "Modes"

    ''' <summary>
    ''' The zoom direction is stored in the shared Fonctions state, which persists across calls; the
    ''' cursor is left unchanged.
    ''' </summary>
    Public Sub PassageModeZoom(ByVal Sens As Fonctions.ZoomSens)
        Fonctions.mSensZoom = Sens
        mMode = Fonctions.ModificationMode.Zoom
    End Sub


    Public Sub PassageModeNormal() Implements ICarteControl.PassageModeNormal
        mMode = Fonctions.ModificationMode.Normal
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PassageModeSelection()
        mMode = Fonctions.ModificationMode.SelectionAuClick
        Me.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' The measured points are reset only when leaving Normal mode or when none exist. Re-entering
    ''' while already measuring therefore keeps the points collected so far.
    ''' </summary>
    Public Sub PassageModeDistanceLignes() Implements ICarteControl.PassageModeDistanceLignes
        If Me.IsModeNormal Or mDistancePts Is Nothing Then
            mDistancePts = New MyTriPointArray
        End If
        mMode = Fonctions.ModificationMode.DistanceLignes
        Formes.Tools.ToolWindowFactory.AfficherToolsDistance(Me)
        P.Invalidate()
        Me.Cursor = Cursors.Cross
    End Sub


    ''' <summary>
    ''' Lasso, circle and rectangle selection all stay in Normal mode; only the shared selection
    ''' shape in Fonctions changes.
    ''' </summary>
    Public Sub PassageModeSelectionLasso()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mSelectionMode = Fonctions.SelectionMode.Lasso
        Me.Cursor = Cursors.Cross
    End Sub

    Public Sub PassageModeSelectionCercle()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle
        Me.Cursor = Cursors.Cross
    End Sub

    Public Sub PassageModeSelectionRectangle()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mSelectionMode = Fonctions.SelectionMode.Rectangle
        Me.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' The three spatial-test choices only set Fonctions.mIntersection and leave the mode and
    ''' cursor as they are.
    ''' </summary>
    Public Sub PassageModeIntersection()
        Fonctions.mIntersection = Fonctions.TypeIntersection.Intersection
    End Sub


    Public Sub PassageModeInclusion()
        Fonctions.mIntersection = Fonctions.TypeIntersection.Inclusion
    End Sub

    Public Sub PassageModeCentroid()
        Fonctions.mIntersection = Fonctions.TypeIntersection.Centroid
    End Sub


    ''' <summary>
    ''' The result is Nothing on both paths; the map toggles its own tooltips.
    ''' </summary>
    Public Function AfficherMasquerInfosBulles() As Object
        If mCarte Is Nothing Then Return Nothing
        mCarte.AfficherMasquerInfosBulles()
    End Function

    ''' <summary>
    ''' The property grid shows onImage when there is one, otherwise the map's first layer, and the
    ''' object list's visibility is toggled.
    ''' </summary>
    Public Function AfficherMasquerListeObjets() As Object
        If mCarte Is Nothing Then Return Nothing
        If onImage IsNot Nothing Then
            TObj.propGrid.SelectedObject = onImage
        Else
            TObj.propGrid.SelectedObject = mCarte(0)
        End If
        TObj.Visible = Not TObj.Visible
    End Function

    Public Function AfficherMasquerCalques() As Object
        If mCarte Is Nothing Then Return Nothing
        AfficherCalques()
    End Function

    ''' <summary>
    ''' Clears the selected layer's values with True, unlike ReInitCouche, which passes False.
    ''' </summary>
    Public Function ReInitValues() As Object
        If mCarte Is Nothing Then Exit Function

        Dim fTa As MyCoucheFactory = Me.GetCoucheFactorySelected()
        If fTa IsNot Nothing Then
            fTa.ClearValeurs(True)
        End If

    End Function

#End Region


    ''' <summary>
    ''' Toggles the map's undo/redo flag and returns its new value; without a map the result is the
    ''' Boolean default, False.
    ''' </summary>
    Public Function BloquerActiverUndoRedo() As Boolean
        If mCarte IsNot Nothing Then
            mCarte.mIsUndoRedoPossible = Not mCarte.mIsUndoRedoPossible
            Return mCarte.mIsUndoRedoPossible
        End If
    End Function

    ''' <summary>
    ''' Copies the current control size, map bounds, band, scale, legend, statistics, title, flow
    ''' and network settings into CONFIG.CARTE, then saves the configuration. Without a map nothing
    ''' is changed.
    ''' </summary>
    Public Function SaveParametresParDefaut()
        If mCarte Is Nothing Then Exit Function
        With mCarte

            Déclarations.CONFIG.CARTE.CadreHeight = Me.Height
            Déclarations.CONFIG.CARTE.CadreWidth = Me.Width

            ' CInt rounds the bounds to the nearest integer, with halves going to the even value,
            ' so 10.5 becomes 10.
            Dim br As MyRectangleF = .Bounds

            Déclarations.CONFIG.CARTE.CarteLeft = CInt(br.Left)
            Déclarations.CONFIG.CARTE.CarteTop = CInt(br.Top)
            Déclarations.CONFIG.CARTE.CarteWidth = CInt(br.Width)
            Déclarations.CONFIG.CARTE.CarteHeight = CInt(br.Height)

            '''''Bandeau IGN
            Déclarations.CONFIG.CARTE.IGNAligne = CInt(.OrientationBandeau)
            Déclarations.CONFIG.CARTE.IGNIsOK = .IsBandeauIGN
            Déclarations.CONFIG.CARTE.IGNColor = .CouleurBandeauIGN
            Déclarations.CONFIG.CARTE.IGNTexte = .TexteBandeauIGN
            Déclarations.CONFIG.CARTE.IGNPolice = .PoliceBandeauIGN

            '''''Texte manquants
            Déclarations.CONFIG.CARTE.mAPTEXTManquant = .Intervals.TEXTManquant

            ''''Echelle
            Déclarations.CONFIG.CARTE.ECHEpaisseur = .mEchelle.Epaisseur
            Déclarations.CONFIG.CARTE.ECHIsAffiche = .mEchelle.IsAffiche
            Déclarations.CONFIG.CARTE.ECHPosX = .mEchelle.Center.X
            Déclarations.CONFIG.CARTE.ECHPosY = .mEchelle.Center.Y

            Déclarations.CONFIG.CARTE.ECHUnite = .mEchelle.Unit.ToString
            Déclarations.CONFIG.CARTE.ECHVFinal = .mEchelle.VFinal
            Déclarations.CONFIG.CARTE.ECHVFormat = .mEchelle.VFormat

            'Legende
            If .Intervals IsNot Nothing Then
                ' Legend settings are taken from the first legend, and only when the intervals
                ' exist and hold at least one class.
                If .Intervals.Count > 0 Then
                    Dim mLegends As MyLegends = .Intervals.mLegends
                    Dim mLegend As Legendes.MyLegend = mLegends.Item(0)
                    ''Graph
                    Déclarations.CONFIG.CARTE.LegIsGraphVisible = .Intervals.mGraphLegend.IsAffiche

                    Déclarations.CONFIG.CARTE.LegOrientation = CInt(mLegends.Orientation)
                    Déclarations.CONFIG.CARTE.LegMacroTexte = mLegend.MacroTexte
                    Déclarations.CONFIG.CARTE.LegFirstMacroTexte = mLegend.FirstMacroTexte
                    Déclarations.CONFIG.CARTE.LegLastMacroTexte = mLegend.LastMacroTexte

                    ' The stored position is the top-left corner, the centre minus half the size.
                    ' For example, centre X 200 with width 100 gives 150.
                    Déclarations.CONFIG.CARTE.LegGraphLeft = CInt(.Intervals.mGraphLegend.CenterGraph.X - .Intervals.mGraphLegend.SizeGraph.Width / 2)
                    Déclarations.CONFIG.CARTE.LegGraphTop = CInt(.Intervals.mGraphLegend.CenterGraph.Y - .Intervals.mGraphLegend.SizeGraph.Height / 2)
                    Déclarations.CONFIG.CARTE.LegGraphWidth = .Intervals.mGraphLegend.SizeGraph.Width
                    Déclarations.CONFIG.CARTE.LegGraphHeight = .Intervals.mGraphLegend.SizeGraph.Height
                End If
            End If


            ' Only the first statistics report is saved.
            If .RapportStatistiques.Count > 0 Then
                Dim RStat As Carte.Couches.Rapports.MyRapportStatistique = .RapportStatistiques.Item(0)

                Déclarations.CONFIG.CARTE.RappPosition = RStat.Position
                Déclarations.CONFIG.CARTE.RappSize = RStat.Size
                Déclarations.CONFIG.CARTE.RappIsRepart = RStat.IsRepart
                Déclarations.CONFIG.CARTE.RappIsHisto = RStat.IsHisto
                Déclarations.CONFIG.CARTE.RappIsMoustache = RStat.IsMoustache

                Déclarations.CONFIG.CARTE.GRF = RStat.mGraphs.mParams.F
                Déclarations.CONFIG.CARTE.GRCouleurPolice = RStat.mGraphs.mParams.CouleurPolice
                Déclarations.CONFIG.CARTE.GRFormatValeur = RStat.mGraphs.mParams.FormatValeur
                Déclarations.CONFIG.CARTE.GRIsBordCadre = RStat.mGraphs.mParams.IsBordCadre
                Déclarations.CONFIG.CARTE.GRIsText = RStat.mGraphs.mParams.IsText
                Déclarations.CONFIG.CARTE.GRIsVerticaleBox = RStat.mGraphs.mParams.IsVerticaleBox
                Déclarations.CONFIG.CARTE.GRIsDensite = RStat.mGraphs.mParams.IsDensite
                Déclarations.CONFIG.CARTE.GRLoi = CInt(RStat.mGraphs.mParams.Loi)
                Déclarations.CONFIG.CARTE.GRParamLoi1 = RStat.mGraphs.mParams.ParamLoi1
                Déclarations.CONFIG.CARTE.GRParamLoi2 = RStat.mGraphs.mParams.ParamLoi2
                Déclarations.CONFIG.CARTE.GRNbClasses = RStat.mGraphs.mParams.NbClasses
                Déclarations.CONFIG.CARTE.GRCouleurTransparent = RStat.mGraphs.mParams.CouleurTransparent
                Déclarations.CONFIG.CARTE.GRIsCouleurTransparent = RStat.mGraphs.mParams.IsCouleurTransparent

                Déclarations.CONFIG.CARTE.GRListeHRef = RStat.mGraphs.mParams.ListeHRef
            End If

            If .mTitre2.Count > 0 Then
                Dim mTitre As Carte.Couches.Titres.MyTitre2 = .mTitre2.Item(0)
                ' An empty title is not saved, so the previous default title is kept.
                If mTitre.mT.Nom <> "" Then
                    Déclarations.CONFIG.CARTE.TexteTitre = mTitre.mT.Nom
                End If
            End If


            ' Only the first flow in enumeration order is used, and the loop exits after it.
            If .Flux.Count > 0 Then

                Dim f As MyFlux
                For Each r As DictionaryEntry In .Flux
                    f = r.Value
                    Déclarations.CONFIG.CARTE.SchemaCouleurDefautFlux = f.SchemaDeCouleurs
                    Déclarations.CONFIG.CARTE.FLUXCouleur = f.Back.Interieur.Col1
                    Déclarations.CONFIG.CARTE.FLUXLargeurMax = CInt(f.Back.Bord.DWidth1)
                    Déclarations.CONFIG.CARTE.FLUXLargeurMin = CInt(f.Back.Bord.DWidth2)
                    Déclarations.CONFIG.CARTE.FLUXEndCap = CInt(f.EndCap)
                    Déclarations.CONFIG.CARTE.FLUXStartCap = CInt(f.StartCap)
                    Exit For

                Next
            End If

            ''Legende des Flux
            Déclarations.CONFIG.CARTE.FLegOrientation = CInt(.mListeCouches.Legende.Orientation)
            ' The legend offset is the map's left (or top) edge minus the legend position, divided
            ' by the map width (or height), then rounded by CInt.
            Déclarations.CONFIG.CARTE.FLegX = CInt((br.X - .mListeCouches.Legende.mLeg.mPosition.X) / br.Width)
            Déclarations.CONFIG.CARTE.FLegY = CInt((br.Y - .mListeCouches.Legende.mLeg.mPosition.Y) / br.Height)


            ''Réseaux
            If .Reseaux.Count > 0 Then

                Dim m As MyReseaux
                For Each r As DictionaryEntry In .Reseaux
                    m = r.Value
                    Déclarations.CONFIG.CARTE.SchemaCouleurDefautReseaux = m.SchemaDeCouleurs
                    Exit For
                Next

            End If

            ' Nothing reaches disk until this save, after all the fields above have been set.
            Config.Configuration.MyCONFIG.Save()
        End With
    End Function

    ''' <summary>
    ''' Shows the options dialog modally and disposes it once it is closed.
    ''' </summary>
    Public Function OptionsParDefaut()
        Dim d As New Formes.Divers.ConfigOPTIONS
        d.ShowDialog()
        d.Dispose()
    End Function

#End Region


#Region "Dessin"

    ''' <summary>
    ''' Skips drawing without a map or with an empty clip rectangle. It clears the surface, renders
    ''' the map and button band off-screen, then draws the bitmap at the origin.
    ''' </summary>
    Friend Sub DrawLight(ByVal e As PaintEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mClipRectangle.Height < 1 Or mClipRectangle.Width < 1 Then Exit Sub

        Dim DW As Graphics = e.Graphics
        Me.DrawVide(e)
        ' The bitmap runs from the origin to the clip rectangle's far corner. A clip at (50, 20)
        ' of size 100 x 80 gives a 150 x 100 bitmap.
        Dim bit As New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
        Dim g As Graphics = Graphics.FromImage(bit)

        mCarte.Draw(g)
        Me.DrawButtonBand(g)
        DW.DrawImage(bit, 0, 0)
        g.Dispose() : bit.Dispose()
    End Sub

    ''' <summary>
    ''' Satisfies the symbol-bar interface by forwarding to DrawLight.
    ''' </summary>
    Private Sub DrawLightSymb(ByVal e As PaintEventArgs) _
            Implements Utilities.Symboles.IBarreSymboleControl.DrawLight
        Me.DrawLight(e)
    End Sub

#End Region




End Class
