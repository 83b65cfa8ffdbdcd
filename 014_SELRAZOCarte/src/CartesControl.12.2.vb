' Public entry points that the host application calls on the map control, each acting on the
' current map (mCarte) or on the layer returned by GetIAttributableSelected. Most of them stop
' with a message box, or silently, when there is no map. The value-join path runs from
' OuvreValeurFonctionSELRAZO, which compiles a generated program and passes its output file to
' OuvreValeurSELRAZO; that method left-joins the file onto the layer's attribute table and
' rebuilds the layer's variables. The area, perimeter and elevation commands compute a Hashtable
' keyed by identifier value and rewrite the attribute table through a temporary file. The mode
' methods only set mMode, mSensZoom or mIntersection and the cursor, and the tool windows are kept
' in fields so that each one is created once and shown again later.
Option Strict Off
Option Explicit On

#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Data
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur

Imports SELRAZO.Parseur.GeoProjections

#End Region

Partial Public Class CartesControl
    Inherits UserControl

#Region "Déclarations"

#End Region

#Region "Modes"

    ''' <summary>
    ''' Returns Nothing when there is no map. Otherwise it opens the filter dialog, which receives
    ''' the whole map, as a modal dialog, unless IsExpire(True) stops it first.
    ''' </summary>
    Public Function CreationDeFondDeCarteAPartirDunFiltre()
        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message41") & vbCrLf & Lang.GetString("CarteControl.Message55"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Return Nothing
        End If
        If IsExpire(True) Then Exit Function
        Dim ff As New Formes.Fonds.FondFiltre(mCarte)
        ff.ShowDialog()
    End Function
    Public Function DessinEncarts()

        If mCarte Is Nothing Then Exit Function

        ' The inset window gets the host form and the map's mEncart, and it opens modeless, so the
        ' map stays usable while it is open.
        Dim cDup As New Formes.Dessin.Duplication.DessinEncarts(AppliForm, mCarte.mEncart)
        cDup.Show()

    End Function
    Public Sub ChangerDeVariableDAnalyse()

        If mCarte Is Nothing Then Exit Sub

        ' Only the selected attributable layer is affected, and nothing happens when no layer is
        ' selected.
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()

        If Not ia Is Nothing Then
            Dim vb As New Formes.Variables.MMTChangeValeur(Me, ia)
            ' The handler is attached before ShowDialog so that value changes made inside the
            ' modal dialog reach onChangeValeur.
            AddHandler vb.ChangeValeur, AddressOf onChangeValeur
            vb.ShowDialog()
        End If

    End Sub
    ''' <summary>
    ''' This overload has no file, so it passes an empty path to DonneesImport and the user picks
    ''' the data inside that dialog.
    ''' </summary>
    Public Sub OuvreValeurSELRAZO(Redessine As Boolean)
        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message41") & vbCrLf & Lang.GetString("CarteControl.Message66"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If
        Dim cd As New Formes.Variables.DonneesImport(Me, "", False)
        cd.ShowDialog()
    End Sub
    ''' <summary>
    ''' iID and iVal are zero-based column positions in the file at Path, while NomVar counts from
    ''' 1, hence the +1. For example, iID = 0 reads NomVar(1).
    ''' </summary>
    Public Sub OuvreValeurSELRAZO(Path As String, iID As Integer, iVal As Integer, Redessine As Boolean)

        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message41") & vbCrLf & Lang.GetString("CarteControl.Message66"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If

        ' The key and value columns are captured by name because both indices are resolved again,
        ' by name, against the joined table further down.
        Dim Var, Val As String
        Dim oTa As New MyTable
        oTa.Fichier = Path
        Var = oTa.NomVar(iID + 1)
        Val = oTa.NomVar(iVal + 1)
        Dim vs As MyVariables = oTa.VariablesAttributs

        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If ia Is Nothing Then Exit Sub
        ' A layer without an attribute table gets a new one that points at the incoming file,
        ' after warning the user.
        If ia.TableSELRAZO Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message63") & vbCrLf & Lang.GetString("CarteControl.Message64"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message34"))
            ia.TableSELRAZO = New MyTable
            ia.TableSELRAZO.Fichier = oTa.Fichier
        End If
        ' A negative IDIndex means the layer has no identifier variable, so there is no key to
        ' join on.
        If ia.IDIndex < 0 Then
            MsgBox(Lang.GetString("CarteControl.Message67"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If
        ' The layer's key name is read before both tables are closed; the join below works from
        ' the files.
        Dim ID As String = ia.TableSELRAZO.mVariables(ia.IDIndex).Nom
        ia.TableSELRAZO.CloseTable()
        oTa.CloseTable()

        ' The join proceeds only when IsIDVar accepts the key column of the incoming file.
        ' Otherwise the user is told to aggregate the duplicated keys first.
        If Not MyFichier.IsIDVar(oTa.Fichier, iID) Then
            MsgBox("La table " & oTa.Fichier & " possède des doublons pour la variable " & Var & vbCrLf & "Vous devez aggréger vos données d'abord.", MsgBoxStyle.OkOnly, "Jointure de valeurs")
            Exit Sub
        End If

        MyFichier.SetHandle(Me)
        ' Joins the layer's key column (ID) to the incoming key column (Var), with SetHandle and
        ' RemoveHandle bracketing the call. The join is then written out as program syntax.
        MyFichier.JointureGaucheID(ia, oTa, ID, Var, False)
        MyFichier.RemoveHandle(Me)
        GenereSyntaxeJOINTUREFICHIER(oTa.Fichier, ID)

        ' Assigning Fichier its own value runs the property setter again before the variable list
        ' is read back from the joined file.
        ia.TableSELRAZO.Fichier = ia.TableSELRAZO.Fichier
        vs = ia.TableSELRAZO.VariablesAttributs
        ' Column positions in the joined table can differ from those in the source file, so both
        ' indices are looked up again by name. IndiceVariable returning -1 for Val skips the
        ' display step below.
        iID = vs.IndiceVariable(ID)
        iVal = vs.IndiceVariable(Val)

        ' Values and variables are cleared before InitVariables, so the layer is rebuilt from the
        ' joined column list rather than mixed with the old one.
        ia.ClearValeurs(False)
        ia.ClearVariables()
        ia.InitVariables(vs)

        ' The value variable is set, recorded as syntax and the table shown only when it survived
        ' the join.
        If iVal > -1 Then
            ia.SetValeurVar(Val, True, True)
            GenereSyntaxeSETVALEURVAR(Val)
            onAfficheDonnees(Me, ia.TableSELRAZO.Fichier)
        End If

    End Sub
    ''' <summary>
    ''' Two stages: ValeursFonction builds a program that writes computed values to FichierSortie,
    ''' and the program is shown and compiled. That output file is then joined like any other value
    ''' file.
    ''' </summary>
    Public Sub OuvreValeurFonctionSELRAZO(Path As String, IndexID As Integer, IndexValeur As Integer, Redessine As Boolean)

        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message41") & vbCrLf & Lang.GetString("CarteControl.Message66"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If

        Dim oTa As New MyTable
        oTa.Fichier = Path
        ' Stops silently when the file at Path yields no variable list.
        If oTa.VariablesAttributs Is Nothing Then Exit Sub
        Dim fs As New SELRAZO.Utilities.Formes.Tableaux.ValeursFonction(Path, IndexID, IndexValeur)
        If fs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            onAffichePGM(fs.Syntaxe)
            onCompile(fs.Syntaxe, True, False)
            Dim oT As New MyTable
            oT.Fichier = fs.FichierSortie
            Dim VarID As Integer = oT.VariablesAttributs.IndiceVariable(fs.VarID.Nom)
            ' Only the first entry of VarValeur becomes the analysis value. Both indices are
            ' resolved by name in the output file, as the join overload expects positions.
            Dim VarVal As Integer = oT.VariablesAttributs.IndiceVariable(fs.VarValeur(0).Nom)
            OuvreValeurSELRAZO(fs.FichierSortie, VarID, VarVal, Redessine)
        End If

    End Sub
    ''' <summary>
    ''' Needs a selected layer that has an identifier and an attribute table. A layer without a
    ''' table is silently ignored.
    ''' </summary>
    Public Sub AjouteVariableAires()
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then
            If ia.IDIndex > -1 Then
                If Not ia.TableSELRAZO Is Nothing Then
                    ' Cancelling the projection dialog leaves pr as Nothing, and the areas are
                    ' still computed with it.
                    Dim ns As New Formes.Transformations.ChoixProj(mCarte.mProjection)
                    Dim pr As IProjection = Nothing
                    If ns.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        pr = ns.mPr
                    End If
                    Dim di As Hashtable = MyIntersection.GetAreas(ia, mCarte.mProjection, pr)
                    AjouteVariableSurface("AIRE", "Aire des polygônes", di, ia.IDIndex, ia.TableSELRAZO)
                End If
            Else
                MsgBox("Le fond de carte ne possède pas de variable identifiant, vous devez en définir une.", MsgBoxStyle.Information, "Pas d'identifiant")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the area command, with the perimeter computation and the PERIMETRE column.
    ''' </summary>
    Public Sub AjouteVariablePerimetres()
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then
            If ia.IDIndex > -1 Then
                If Not ia.TableSELRAZO Is Nothing Then
                    Dim ns As New Formes.Transformations.ChoixProj(mCarte.mProjection)
                    Dim pr As IProjection = Nothing
                    If ns.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        pr = ns.mPr
                    End If
                    Dim di As Hashtable = MyIntersection.GetPerimetres(ia, mCarte.mProjection, pr)
                    AjouteVariableSurface("PERIMETRE", "Périmetre des polygônes", di, ia.IDIndex, ia.TableSELRAZO)
                End If
            Else
                MsgBox(Lang.GetString("CarteControl.Message70"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same checks as the area command, but the Hashtable holds a MyTriPoint per identifier, which
    ''' feeds two columns instead of one.
    ''' </summary>
    Public Sub AjouteVariableDeniveles()
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then
            If ia.IDIndex > -1 Then
                If Not ia.TableSELRAZO Is Nothing Then
                    Dim ns As New Formes.Transformations.ChoixProj(mCarte.mProjection)
                    Dim pr As IProjection = Nothing
                    If ns.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        pr = ns.mPr
                    End If
                    Dim di As Hashtable = MyIntersection.GetDeniveles(ia, mCarte.mProjection, pr)
                    AjouteVariableDeniveles(di, ia.IDIndex, ia.TableSELRAZO)
                End If
            Else
                MsgBox(Lang.GetString("CarteControl.Message70"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rewrites the whole table row by row into a temporary file, filling NomVar from di for each
    ''' row whose identifier value is a key in di. If NomVar already exists it is reused, so running
    ''' the command again overwrites the previous values.
    ''' </summary>
    Private Sub AjouteVariableSurface(ByVal NomVar As String, ByVal Label As String, ByVal di As Hashtable, _
    ByVal IDIndex As Integer, ByVal oTa As MyTable)
        Dim F As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("TEMP"), "_temp", "selrazo")
        Dim oTs As New MyTable
        oTs.NouveauFichier = F
        Dim mVars As MyVariables = oTa.VariablesAttributs
        If mVars.IsNouvelleVariable(NomVar) Then
            mVars.Add(NomVar, MyVariable.TypeDeVariable.Numeric, "# ##0", Label)
        End If
        Dim idI As Integer = mVars.IndiceVariable(NomVar)
        oTs.InitTab(mVars)
        ' Rows are read from 1 to oTa.N inclusive.
        For i As Integer = 1 To oTa.N
            Dim ts() As String = oTa.RecupLigneTexte(i)
            ' Rows read from the file are shorter than the new variable list. For example, with 5
            ' columns plus AIRE, Count is 6 and ts grows to indices 0 to 5, with AIRE at 5.
            If mVars.Count > ts.Length Then ReDim Preserve ts(mVars.Count - 1)
            ' The cell in the identifier column is the lookup key. Rows whose key is absent from
            ' di keep whatever the cell already held.
            If di.Contains(ts(IDIndex)) Then
                Dim vl As Double = CDbl(di(ts(IDIndex)))
                ' The number is stored as text through CStr, which formats it with the current
                ' culture.
                ts(idI) = CStr(vl)
            End If
            mVars.SetValues(ts)
            oTs.RempliTab(mVars, True)
        Next
        ' The source table is closed and the temporary file finished before the copy overwrites
        ' the source file. The data views are refreshed only after that, and the temporary file is
        ' deleted last.
        oTa.CloseTable()
        oTs.RempliFin()
        onCopieFicSansDecomp(F, oTa.Fichier, "")
        onAfficheDonnees(Me, oTa.Fichier)
        DCBind()
        DataBind(False)
        IO.File.Delete(F)
    End Sub
    ''' <summary>
    ''' Same rewrite as AjouteVariableSurface, with two columns: the X of each MyTriPoint goes to
    ''' DENIVELE_PLUS and the Y goes to DENIVELE_MOINS.
    ''' </summary>
    Private Sub AjouteVariableDeniveles(ByVal di As Hashtable, ByVal IDIndex As Integer, ByVal oTa As MyTable)
        Dim F As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("TEMP"), "_temp", "selrazo")
        Dim oTs As New MyTable, ns As String
        oTs.NouveauFichier = F
        Dim mVars As MyVariables = oTa.VariablesAttributs
        ns = "DENIVELE_PLUS"
        If mVars.IsNouvelleVariable(ns) Then
            mVars.Add(ns, MyVariable.TypeDeVariable.Numeric, "# ##0", "Dénivelé +")
        End If
        Dim idI As Integer = mVars.IndiceVariable(ns)
        ns = "DENIVELE_MOINS"
        If mVars.IsNouvelleVariable(ns) Then
            mVars.Add(ns, MyVariable.TypeDeVariable.Numeric, "# ##0", "Dénivelé -")
        End If
        Dim idI2 As Integer = mVars.IndiceVariable(ns)
        oTs.InitTab(mVars)
        For i As Integer = 1 To oTa.N
            Dim ts() As String = oTa.RecupLigneTexte(i)
            ' Adding both columns can make the list two longer than a row read from the file,
            ' hence the resize.
            If mVars.Count > ts.Length Then ReDim Preserve ts(mVars.Count - 1)
            If di.Contains(ts(IDIndex)) Then
                Dim t As MyTriPoint = CType(di(ts(IDIndex)), MyTriPoint)
                ts(idI) = CStr(t.X)
                ts(idI2) = CStr(t.Y)
            End If
            mVars.SetValues(ts)
            oTs.RempliTab(mVars, True)
        Next
        oTa.CloseTable()
        oTs.RempliFin()
        onCopieFicSansDecomp(F, oTa.Fichier, "")
        onAfficheDonnees(Me, oTa.Fichier)
        DCBind()
        DataBind(False)
        IO.File.Delete(F)
    End Sub
    ''' <summary>
    ''' Clears the selected layer's values with ClearValeurs(False), whereas ReInitValues passes
    ''' True.
    ''' </summary>
    Public Function ReInitCarte()
        If mCarte Is Nothing Then Exit Function
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then ia.ClearValeurs(False)
    End Function
    ''' <summary>
    ''' Builds quartile classes on the selected layer. SemiDePoints calls this first when the map
    ''' has an analysis value.
    ''' </summary>
    Public Function CreeClasseQuartiles()
        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message73"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then
            ia.SetClasseQuartile()
        End If
    End Function

#End Region

#Region "Analyse"

    ''' <summary>
    ''' Checks run in order: a map, IsExpire, then layer variables, graphs and at least one
    ''' potential supplementary variable. Each of the six listed diagram types is stored on the
    ''' layer's graphs before DiagrammesAvecSup draws it.
    ''' </summary>
    Public Sub Analyse(T As MyGraph.TypeDiagramme)

        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message74"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If
        If IsExpire(False) Then Exit Sub

        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then
            If ia.Variables Is Nothing Then
                MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message74"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
                Exit Sub
            End If
            ' Without a graphs object the layer cannot hold a diagram type, so the method stops
            ' with a message.
            If Not ia.Graphs Is Nothing Then
                Dim aVars As Base.Variables.MyVariables = ia.Variables.GetVarsSupPotentielles
                If aVars.Count <> 0 Then
                    Select Case T
                        Case MyGraph.TypeDiagramme.Batons
                            ia.Graphs.mType = MyGraph.TypeDiagramme.Batons
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.Disques
                            ia.Graphs.mType = MyGraph.TypeDiagramme.Disques
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.NuageDePoints
                            ia.Graphs.mType = MyGraph.TypeDiagramme.NuageDePoints
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.Secteurs
                            ia.Graphs.mType = MyGraph.TypeDiagramme.Secteurs
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.SecteursAffrontes
                            ia.Graphs.mType = MyGraph.TypeDiagramme.SecteursAffrontes
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.Symboles
                            ia.Graphs.mType = MyGraph.TypeDiagramme.Symboles
                            DiagrammesAvecSup()
                        Case MyGraph.TypeDiagramme.Icones
                        Case Else
                    End Select

                Else
                    MsgBox(Lang.GetString("CarteControl.Message75") & vbCrLf & Lang.GetString("CarteControl.Message76"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
                    Exit Sub
                End If
            Else
                MsgBox(Lang.GetString("CarteControl.Message77"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike Analyse, this works on the map's own Vars and mGraphs, not on the selected layer, and
    ''' always draws a scatter of points.
    ''' </summary>
    Public Function SemiDePoints()
        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message78"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If

        If Not mCarte.Vars Is Nothing Then
            ' When Vars exists but is empty, no message is shown and execution goes on to the
            ' intervals and the variable check below.
            If mCarte.Vars.Count > 0 Then
                If mCarte.mValeurIndex > -1 Then
                    CreeClasseQuartiles()
                Else
                    MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message78"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
                    Exit Function
                End If
            End If
        Else
            MsgBox(Lang.GetString("CarteControl.Message72") & vbCrLf & Lang.GetString("CarteControl.Message78"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If

        ' The intervals are applied before the supplementary variables are read, and P is
        ' invalidated only after a diagram was requested.
        mCarte.AppliquerIntervalles()

        Dim aVars As Base.Variables.MyVariables = mCarte.Vars.GetVarsSupPotentielles
        If aVars.Count <> 0 Then
            mCarte.mGraphs.mType = MyGraph.TypeDiagramme.NuageDePoints
            DiagrammesAvecSup()
        Else
            MsgBox(Lang.GetString("CarteControl.Message75") & vbCrLf & Lang.GetString("CarteControl.Message76"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If
        P.Invalidate()
    End Function
    Public Function DistancesZonesPoints()
        If mCarte Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message79") & vbCrLf & Lang.GetString("CarteControl.Message80"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If

        ' An empty map exits silently. The dialog is closed whatever its result, and the output
        ' path is reported only on OK.
        If mCarte.Count = 0 Then Exit Function
        Dim db As New Formes.Distances.DistanceMatrice(mCarte)
        If db.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            MsgBox("La matrice des distances est créée dans le fichier" & vbCrLf & db.Fichier.Text, MsgBoxStyle.Information, "Distances")
        End If
        db.Close()

    End Function

#End Region

#Region "Geocodage"

    ''' <summary>
    ''' The address window is created once and kept in DAdresses. Later calls only make it visible
    ''' again, and the repaint runs in every branch, including when there is no connection.
    ''' </summary>
    Public Sub RechercherAdresses()
        If MyTelechargement.IsConnected Then
            If DAdresses Is Nothing Then
                DAdresses = New Formes.Geocodage.RechercheAdresse(AppliForm, Me)
                DAdresses.Show()
            Else
                If Not DAdresses.Visible Then DAdresses.Visible = True
            End If
        Else
            MsgBox("Vous devez disposer d'une connexion internet pour rechercher des adresses", MsgBoxStyle.Information, "Recherche d'adresses")
        End If

        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Same reuse pattern as RechercherAdresses, with DDistanceAdresses.
    ''' </summary>
    Public Sub RechercherDistanceAdresses()
        If MyTelechargement.IsConnected Then
            If DDistanceAdresses Is Nothing Then
                DDistanceAdresses = New Formes.Geocodage.RechercheDistanceAdresse(AppliForm, Me)
                DDistanceAdresses.Show()
            Else
                If Not DDistanceAdresses.Visible Then DDistanceAdresses.Visible = True
            End If
        Else
            MsgBox("Vous devez disposer d'une connexion internet pour rechercher des adresses", MsgBoxStyle.Information, "Recherche d'adresses")
        End If

        P.Invalidate()
    End Sub

#End Region

#Region "Transformations"

    ''' <summary>
    ''' Flips IsDrawOnSurvol and returns the new state, so the caller can update a toggle from the
    ''' result.
    ''' </summary>
    Public Function DrawOnSurvolActiverDesactiver() As Boolean
        IsDrawOnSurvol = Not IsDrawOnSurvol
        Return IsDrawOnSurvol
    End Function
    Public Sub AfficherZoom()
        If IsExpire(False) Then Exit Sub
        If mCarte Is Nothing Then Exit Sub

        ' Init(Nothing, Nothing) runs when the zoom window is created and again each time a hidden
        ' one is shown, but not when it is already visible.
        If DZoom Is Nothing Then
            DZoom = New Formes.Transformations.ChoixZoom(AppliForm, Me)
            DZoom.Init(Nothing, Nothing)
            DZoom.Show()
        Else
            If Not DZoom.Visible Then
                DZoom.Init(Nothing, Nothing)
                DZoom.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike the other mode switches, the zoom mode leaves the cursor unchanged.
    ''' </summary>
    Public Sub PassageModeZoom(Sens As ZoomSens)
        mSensZoom = Sens
        mMode = ModificationMode.Zoom
    End Sub
    Public Sub PassageModeNormal()
        mMode = ModificationMode.Normal
        Cursor = Cursors.Default
    End Sub
    Public Sub PassageModeSelection()
        mMode = ModificationMode.Selection
        Cursor = Cursors.Cross
    End Sub
    Public Sub PassageModeDistanceLignes()
        ' The measured points are reset only when coming from normal mode or when none exist yet,
        ' so re-entering from another mode keeps the points collected so far.
        If IsModeNormal() Or mDistancePts Is Nothing Then mDistancePts = New MyTriPointArray
        mMode = ModificationMode.DistanceLignes

        If DDist Is Nothing Then
            DDist = New Formes.Distances.ADistance(AppliForm, Me)
            DDist.Show()
        Else
            If Not DDist.Visible Then DDist.Visible = True
        End If
        P.Invalidate()

        Cursor = Cursors.Cross
    End Sub
    Public Sub PassageModeSelectionCercle()
        ' Circle and rectangle selection both start at their first-step mode values (…Debut).
        mMode = ModificationMode.SelectionCercleDebut
        Cursor = Cursors.Cross
    End Sub
    Public Sub PassageModeSelectionRectangle()
        mMode = ModificationMode.SelectionRectangle2Debut
        Cursor = Cursors.Cross
    End Sub
    ''' <summary>
    ''' These three switches set only mIntersection and leave mMode and the cursor unchanged.
    ''' </summary>
    Public Sub PassageModeIntersection()
        mIntersection = TypeIntersection.Intersection
    End Sub
    Public Sub PassageModeInclusion()
        mIntersection = TypeIntersection.Inclusion
    End Sub
    Public Sub PassageModeCentroid()
        mIntersection = TypeIntersection.Centroid
    End Sub

#End Region

#Region "Affichage"

    Public Function AfficherMasquerInfosBulles()
        If mCarte Is Nothing Then Exit Function

        mCarte.AfficherMasquerInfosBulles()
    End Function
    Public Function AfficherMasquerListeObjets()
        If mCarte Is Nothing Then Exit Function
        ' The property grid shows onImage when it is set, otherwise the map's first item. Each
        ' call flips the panel's visibility.
        If Not onImage Is Nothing Then
            TObj.propGrid.SelectedObject = onImage
        Else
            TObj.propGrid.SelectedObject = mCarte(0)
        End If
        TObj.Visible = Not TObj.Visible
    End Function
    Public Function AfficherMasquerCalques()
        If mCarte Is Nothing Then Exit Function
        AfficherCalques()
    End Function
    Public Function ImportDonnees(ListeVariables As String) As String
        Dim ad As New AssistEXCEL
        AddHandler ad.AffichePGM, AddressOf onAffichePGM
        AddHandler ad.Compile, AddressOf onCompile
        AddHandler ad.VisualiserPGM, AddressOf SELRAZO.Utilities.Fonctions.EventRaiser.VisualiserPGM
        ad.ListeVariablesRequises = ListeVariables
        ' Any dialog result other than None takes the table name from the Excel page. Otherwise
        ' the return value is still Nothing when it is handed to RenvoiFichier.
        If ad.ShowDialog <> System.Windows.Forms.DialogResult.None Then
            ImportDonnees = ad.ExcelTableMMT1.Nom.Text
        End If
        ad.Close()
        ImportDonnees = RenvoiFichier(ImportDonnees)
    End Function
    Public Function ReInitValues()
        If mCarte Is Nothing Then Exit Function
        Dim ia As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not ia Is Nothing Then ia.ClearValeurs(True)
    End Function
    ''' <summary>
    ''' Flips the map's undo/redo flag and returns the new value. With no map it returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Function BloquerActiverUndoRedo() As Boolean
        If mCarte Is Nothing Then Exit Function
        mCarte.mIsUndoRedoPossible = Not mCarte.mIsUndoRedoPossible
        BloquerActiverUndoRedo = mCarte.mIsUndoRedoPossible
    End Function

#End Region

End Class
