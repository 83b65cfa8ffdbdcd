' Applies a chosen variable to the selected map layer, handles the control's keyboard shortcuts,
' and writes script text that mirrors what the user did. The public setters read the layer
' category from mPanelDC.ListeGroupe and the layer name from mPanelDC.NomGroupe, or fetch the
' active layer through GetCoucheFactorySelected. After a change they usually redraw the affected
' layer, then mCarte.RedrawBMPFinal, then P.Invalidate so the picture box repaints. Key handling
' shares IsControlPressed between KeyDown and KeyUp to detect Ctrl chords. Every GenereSyntaxe
' method builds a "Proc … ; Finproc ;" block and passes it to onAffichePGM only when
' IsGenereCodePGM is set; otherwise the text is discarded.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Geocodage
Imports Selrazo.Graph.XYGraph
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Couches.cAttributs
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Couches
Imports Selrazo.db.DataTable
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Reseaux
Imports System.Collections
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Couches.Flux
Imports System.Windows.Forms
Imports Selrazo.Carte.Couches.Cercles
Imports SELRAZO.Carte.Base.cEvents
Imports SELRAZO.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Attributs
Imports Selrazo.Carte.Couches.Etiquettes
Imports Selrazo.Windows.Forms.DockForms
Imports Selrazo.Carte.Couches.Legendes
Imports Selrazo.Windows.Forms.DockForms.DockPanelControl
Imports Selrazo.Windows.Forms.DockForms.DockPanelCarteNew
Imports Selrazo.Carte.MyPBox

Partial Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Variables"

#End Region

#Region "Interface ICarteControl"

    ''' <summary>
    ''' Hands the variable to the active layer and does nothing when no map or no layer is selected.
    ''' It emits no script text, unlike SetValeurVar or SetEtiquettes.
    ''' </summary>
    Public Sub SetDiagrammesVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim cf As MyCoucheFactory = GetCoucheFactorySelected()
        If cf IsNot Nothing Then
            cf.SetDiagrammesVar(NomVar, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Enum.Parse with ignoreCase True turns the group list text into a TypeDeParent, so "flux" and
    ''' "Flux" both match. Text that names no member raises an exception. Option Strict Off lets the
    ''' Object returned by Parse be assigned without a cast. Only the Flux and Reseau categories do
    ''' anything.
    ''' </summary>
    Public Sub SetIDORIVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TypeDeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text, True)
        Select Case TypeDeParent
            Case TypeDeParent.Flux
                ' The layer is looked up by the name shown in the panel. An empty layer, or one
                ' with no data table, is left unchanged.
                Dim OnFlu As MyFlux = CType(mCarte.Flux.Item(Me.mPanelDC.NomGroupe.Text), MyFlux)
                If OnFlu IsNot Nothing Then
                    If OnFlu.Count > 0 And OnFlu.TableSELRAZO IsNot Nothing Then
                        If OnFlu.Variables.VariableExiste(NomVar) Then
                            Dim iVar As Integer = OnFlu.Variables.IndiceVariable(NomVar)
                            ' The current origin type and GRORI are passed back unchanged, so only
                            ' the column index of the origin identifier moves.
                            OnFlu.SetIDOriIndex(iVar, OnFlu.TypeDeFluORI, OnFlu.GRORI)
                            ' The progress bar wraps the two redraw steps. The flux layer is
                            ' rebuilt first, because RedrawBMPFinal composes the final bitmap from
                            ' the layer images.
                            InitialiseProgressBar(2)
                            onDemarreProgress()
                            ProgressInfoText("Dessin des flux")
                            mCarte.RedrawFlux(False)
                            mCarte.RedrawBMPFinal()
                            onFinProgress()
                            P.Invalidate()
                        End If
                    End If
                End If
            ' For networks only the origin-node column index is set. This branch does no redraw or
            ' repaint, unlike the Flux branch.
            Case TypeDeParent.Reseau
                Dim OnReseau As MyReseaux = CType(mCarte.Reseaux.Item(Me.mPanelDC.NomGroupe.Text), MyReseaux)
                If OnReseau IsNot Nothing Then
                    If OnReseau.Count > 0 And OnReseau.TableSELRAZO IsNot Nothing Then
                        If OnReseau.Variables.VariableExiste(NomVar) Then
                            Dim iVar As Integer = OnReseau.Variables.IndiceVariable(NomVar)
                            OnReseau.SetNoeudOriIndex(iVar)
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only the Cercle category is handled, and any other category returns silently. The variable
    ''' must exist in the layer's variable list, and its index, not its name, is stored as the
    ''' radius source.
    ''' </summary>
    Public Sub SetRayonCercleVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TypeDeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text, True)
        Select Case TypeDeParent
            Case TypeDeParent.Cercle
                Dim oCoucheCercle As MyCercles = CType(mCarte.Cercles.Item(Me.mPanelDC.NomGroupe.Text), MyCercles)
                If oCoucheCercle IsNot Nothing Then
                    If oCoucheCercle.Count > 0 And oCoucheCercle.TableSELRAZO IsNot Nothing Then
                        If oCoucheCercle.Variables.VariableExiste(NomVar) Then
                            Dim iVar As Integer = oCoucheCercle.Variables.IndiceVariable(NomVar)
                            oCoucheCercle.SetVarRayonIndex(iVar)
                            InitialiseProgressBar(2)
                            onDemarreProgress()
                            ProgressInfoText("Dessin des cercles")
                            ' Only this circle layer's base image is rebuilt before the final
                            ' bitmap is recomposed, so other layers keep their cached images.
                            oCoucheCercle.RedrawIABase()
                            mCarte.RedrawBMPFinal()
                            onFinProgress()
                            P.Invalidate()
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors SetIDORIVar for the destination side: SetIDDestIndex for flows and SetNoeudDestIndex
    ''' for networks. The network branch again does no redraw.
    ''' </summary>
    Public Sub SetIDDESTVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TypeDeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text, True)
        Select Case TypeDeParent
            Case TypeDeParent.Flux
                Dim OnFlu As MyFlux = CType(mCarte.Flux.Item(Me.mPanelDC.NomGroupe.Text), MyFlux)
                If OnFlu IsNot Nothing Then
                    If OnFlu.Count > 0 And OnFlu.TableSELRAZO IsNot Nothing Then
                        If OnFlu.Variables.VariableExiste(NomVar) Then
                            Dim iVar As Integer = OnFlu.Variables.IndiceVariable(NomVar)
                            ' The current destination type and GRDEST are passed back unchanged,
                            ' so only the destination identifier column changes.
                            OnFlu.SetIDDestIndex(iVar, OnFlu.TypeDeFluDEST, OnFlu.GRDEST)
                            InitialiseProgressBar(2)
                            onDemarreProgress()
                            ProgressInfoText("Dessin des flux")
                            mCarte.RedrawFlux(False)
                            mCarte.RedrawBMPFinal()
                            onFinProgress()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Reseau
                Dim OnReseau As MyReseaux = CType(mCarte.Reseaux.Item(Me.mPanelDC.NomGroupe.Text), MyReseaux)
                If OnReseau IsNot Nothing Then
                    If OnReseau.Count > 0 And OnReseau.TableSELRAZO IsNot Nothing Then
                        If OnReseau.Variables.VariableExiste(NomVar) Then
                            Dim iVar As Integer = OnReseau.Variables.IndiceVariable(NomVar)
                            OnReseau.SetNoeudDestIndex(iVar)
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Var must not be Nothing, because Var.Nom is read as soon as a layer is selected. The script
    ''' line is written before the labels are added, so the displayed program follows the user's
    ''' order of actions.
    ''' </summary>
    Public Sub SetEtiquettes(ByVal Var As MyVariable)
        If mCarte Is Nothing Then Exit Sub

        ' Récupère la catégorie de couche sélectionnée
        Dim tp As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text(), True)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        ' Affecte les étiquettes
        If cf IsNot Nothing Then
            Me.GenereSyntaxeSETETIQUETTES(Var.Nom)
            ' The labels are registered in the map-level label collection for this layer, and then
            ' the layer redraws its own labels from that collection.
            Me.mCarte.mEtiquettes.AddEtiquettes(cf, Var)
            cf.RedrawEtiquettes()
            Me.mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The report is placed with centre 150, 100. GenereSyntaxeRAPPORTSTAT writes the same CentreX
    ''' and CentreY, so change both together to keep the script able to reproduce the screen.
    ''' </summary>
    Public Sub CreerRapportStatistique(ByVal Var As MyVariable)
        If mCarte Is Nothing Then Exit Sub
        Dim cf As MyCoucheFactory = GetCoucheFactorySelected()
        If cf IsNot Nothing Then
            Me.GenereSyntaxeRAPPORTSTAT(Var.Nom)
            cf.SetRapportStatistique(Var, 150, 100, True)
        End If
    End Sub

    ''' <summary>
    ''' An empty name returns before any script is generated or the layer is touched.
    ''' </summary>
    Public Sub SetValeurVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        If NomVar = "" Then Exit Sub
        Dim cf As MyCoucheFactory = GetCoucheFactorySelected()
        If cf IsNot Nothing Then
            Me.GenereSyntaxeSETVALEURVAR(NomVar)
            cf.SetValeurVar(NomVar, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Rejects an empty name, then switches the layer's category variable. No script is emitted.
    ''' The enum parse still raises an exception when the group list text is not a valid category
    ''' name.
    ''' </summary>
    Public Sub SetCategorieVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        If NomVar = "" Then Exit Sub
        Dim TypeDeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text, True)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf IsNot Nothing Then
            cf.SetCategorieVar(NomVar, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Removes the variable through the layer factory. There is no empty-name check here and no
    ''' script output.
    ''' </summary>
    Public Sub SetSupprimeVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim cf As MyCoucheFactory = GetCoucheFactorySelected()
        If cf IsNot Nothing Then
            cf.SetSupprimeVar(NomVar, True)
        End If
    End Sub

#End Region

#Region "Clavier"

    ''' <summary>
    ''' Only the Control key is recorded, so that KeyUp can recognise chords. Every key press is
    ''' marked as handled.
    ''' </summary>
    Private Sub CartesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Chords are detected on key release using the flag set in KeyDown. After each chord the flag
    ''' is cleared, so the next chord depends on a fresh Control KeyDown.
    ''' </summary>
    Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If mCarte Is Nothing Then Exit Sub
        ' The active layer is fetched once, before branching, and may be Nothing. The Ctrl+A
        ' branch checks it before use.
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()

        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.A Then
            If cf IsNot Nothing Then
                ' The current selection is cleared before SelectALL, so that only the active
                ' layer's features end up selected. SetMenuSelection then refreshes the
                ' selection-dependent menus from that layer.
                ClearSelected(True)
                cf.SelectALL()
                P.Invalidate()
                SetMenuSelection(cf)
            End If
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.C Then
            ' After copy or paste, the control takes focus and moves to the front so that later
            ' key events keep reaching it.
            CopierProprietesSelection()
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()
        ElseIf IsControlPressed And e.KeyCode = Keys.V Then
            CollerProprietesSelection()
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete acts on whatever lies under the mouse, converted to P's client coordinates.
            ' The branches are tested in a fixed order: inset in inset mode, image in image mode,
            ' statistics report, map graph, layer legend graph, and finally the selected object in
            ' object mode. Only the first match acts.
            Dim Pt As Point = P.PointToClient(Cursor.Position)
            If mMode = ModificationMode.ModifieEncart Then
                If mSelEncart IsNot Nothing Then
                    If Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.61", "ENCART", mSelEncart.Calque) = DialogResult.Yes Then
                        ' FilesID collects the rectangles that RedrawBMPFinalPartiel must repaint.
                        ' It is cleared first so that areas from a previous partial redraw are not
                        ' repainted again. Both the current and the original screen bounds of the
                        ' inset are queued so that no trace remains at either spot.
                        CType(mCarte.FilesID, ArrayList).Clear()
                        mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                        mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                        mCarte.mEncart.Remove(mSelEncart.Calque)
                        ' The selection is dropped and the mode returns to Normal, so later mouse
                        ' handling no longer refers to the removed inset.
                        mSelEncart = Nothing
                        mMode = ModificationMode.Normal
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            ElseIf mMode = ModificationMode.ModifieImage Then
                If Me.onImage IsNot Nothing Then
                    If Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.62", "IMAGE", onImage.FullPath) = DialogResult.Yes Then
                        ' The image's bounds are queued before the image is removed from the
                        ' collection, while the bounds are still readable.
                        CType(mCarte.FilesID, ArrayList).Clear()
                        mCarte.AddFilesID(Me.onImage.Bounds)
                        mCarte.mImages.Remove(onImage.Calque)
                        Me.onImage = Nothing
                        mMode = ModificationMode.Normal
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            ElseIf mCarte.IsOnRapport(Pt.X, Pt.Y) Then
                ' IsOnRapport was true for this point, so GetRapport is expected to return the
                ' report found at the same coordinates.
                Dim OnRapport As MyRapportStatistique = mCarte.RapportStatistiques.GetRapport(Pt.X, Pt.Y)
                If Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.22", "ID", OnRapport.ID) = DialogResult.Yes Then
                    CType(mCarte.FilesID, ArrayList).Clear()
                    mCarte.AddFilesID(OnRapport.GetBounds)
                    mCarte.RapportStatistiques.Remove(OnRapport.ID)
                    ' A wait cursor is shown only around the partial redraw, which can be slow,
                    ' and is restored before the repaint request.
                    P.Cursor = Cursors.WaitCursor
                    mCarte.RedrawBMPFinalPartiel()
                    P.Cursor = Cursors.Default
                    P.Invalidate()
                End If
            ElseIf mCarte.mGraphiques.IsOnGraph(Pt.X, Pt.Y) Then
                Dim OnGraphique As MyGraphique = mCarte.mGraphiques.GetGraph(Pt.X, Pt.Y)
                If Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.23", "ID", OnGraphique.ID) = DialogResult.Yes Then
                    CType(mCarte.FilesID, ArrayList).Clear()
                    mCarte.AddFilesID(OnGraphique.GetBounds)
                    mCarte.mGraphiques.Remove(OnGraphique.ID)
                    P.Cursor = Cursors.WaitCursor
                    mCarte.RedrawBMPFinalPartiel()
                    P.Cursor = Cursors.Default
                    P.Invalidate()
                End If
            ElseIf IsOnGraph(cf, Pt.X, Pt.Y) Then
                ' The layer legend graph is hidden rather than removed, and without a confirmation
                ' prompt. Both the legend area and the graph area are queued, because the dock
                ' manager redraws the legend layout after the graph is hidden.
                cf.Intervals.mGraphLegend.IsAffiche = False
                P.Cursor = Cursors.WaitCursor
                CType(mCarte.FilesID, ArrayList).Clear()
                mCarte.AddFilesID(cf.Intervals.mLegends.GetBounds)
                mCarte.AddFilesID(cf.Intervals.mGraphLegend.GetBounds)
                mCarte.mDockManager.Redraw(mCarte, cf.Intervals.mGraphLegend)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            ElseIf mMode = ModificationMode.ModifieObjets And mSelObjet IsNot Nothing Then
                If Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.24", "ID", mSelObjet.ID) = DialogResult.Yes Then
                    ' Objects are grouped under a key, so the selected object is removed from its
                    ' group, and an emptied group is removed altogether. Comparing a String with
                    ' Nothing in VB treats Nothing as "", so an empty key also skips the deletion.
                    Dim Cle As String = mCarte.mObjets.GetCleObjet(mSelObjet)
                    If Cle <> Nothing Then
                        mCarte.mObjets.Item(Cle).Remove(mSelObjet.ID)
                        If mCarte.mObjets.Item(Cle).Count = 0 Then
                            mCarte.mObjets.Remove(Cle)
                        End If
                        P.Cursor = Cursors.WaitCursor
                        ' Object deletion redraws the whole object layer and the full final
                        ' bitmap, not a partial area.
                        mCarte.RedrawObjets()
                        mCarte.RedrawBMPFinal()
                        P.Cursor = Cursors.Default
                        P.Invalidate()
                    End If
                End If
            End If
        End If
        e.Handled = True
    End Sub

#End Region

#Region "Metafichier"

    ''' <summary>
    ''' Emits a block that selects the active layer and joins a data file to it by VarID. The file
    ''' path becomes library.name without its extension and is passed through SetEchappement before
    ''' it is quoted.
    ''' </summary>
    Public Sub GenereSyntaxeJOINTUREFICHIER(ByVal Fichier As String, ByVal NomvarID As String)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  Select Couche = '" & cf.NomCouche & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "  JointureFichier Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier)) & "' VarID = '" & NomvarID & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' When the legend file's folder is already a registered library, that library's name is used.
    ''' Otherwise a temporary library _TEMP1 is declared before the Legende line and erased after
    ''' it. For example, a file leg.lgd in an unregistered folder produces LIB/Chem/Nom _TEMP1, then
    ''' "Legende Carte Fichier = _TEMP1.leg.lgd", then LIB/Nom _TEMP1/Efface.
    ''' </summary>
    Public Sub GenereSyntaxeOUVRELEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal Fichier As String)
        Dim oFile As New System.IO.FileInfo(Fichier)
        Dim IsTempLibCreated As Boolean = False
        Dim NomLib As String = ""
        Dim Syntaxe As String = ""
        If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(oFile.Directory.FullName) Then
            NomLib = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(oFile.Directory.FullName)
        Else
            IsTempLibCreated = True
            NomLib = "_TEMP1"
            Syntaxe = Syntaxe & "Proc LIB ;" & vbCrLf
            Syntaxe = Syntaxe & "  Chem " & oFile.Directory.FullName & " ;" & vbCrLf
            Syntaxe = Syntaxe & "  Nom _TEMP1 ;" & vbCrLf
            Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        End If
        Syntaxe = Syntaxe & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                ' oFile.Name keeps the extension here, unlike the other generators, which use the
                ' library-name helpers.
                Syntaxe = Syntaxe & "  Legende Carte Fichier = " & NomLib & "." & oFile.Name & " ;" & vbCrLf
            Case Else
                ' For any category other than the map itself, the category name and the layer name
                ' identify which legend to load.
                Syntaxe = Syntaxe & "  Legende " & TP.ToString & " = " & Nomcouche & " Fichier = " & NomLib & "." & oFile.Name & " ;" & vbCrLf
        End Select
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If IsTempLibCreated Then
            Syntaxe = Syntaxe & "Proc LIB ;" & vbCrLf
            Syntaxe = Syntaxe & "  Nom _TEMP1 ;" & vbCrLf
            Syntaxe = Syntaxe & "  Efface ;" & vbCrLf
            Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        End If
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    Public Sub GenereSyntaxeSETVALEURVAR(ByVal Nomvar As String)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub
        Dim Syntaxe As String
        Syntaxe = "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  Select Couche = '" & cf.NomCouche & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "  SetVarAnalyse Var = '" & Nomvar & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' This parse omits ignoreCase, so unlike the setters above, the group list text must match the
    ''' enum member's case exactly.
    ''' </summary>
    Public Sub GenereSyntaxeRAPPORTSTAT(ByVal Nomvar As String)
        Dim TypeDeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub
        Dim Syntaxe As String
        Syntaxe = "Proc CARTE ;" & vbCrLf
        Select Case TypeDeParent
            Case TypeDeParent.Carte
                ' The statistics list and the centre 150, 100 are fixed, and they match the values
                ' used by CreerRapportStatistique. A map-level report omits the "= layer" part.
                Syntaxe = Syntaxe & "  RapportStat Var = " & Nomvar & " " & TypeDeParent.ToString & " N Somme Moyenne Variance Std Min Max CentreX = 150 CentreY = 100 ;" & vbCrLf
            Case Else
                Syntaxe = Syntaxe & "  RapportStat Var = " & Nomvar & " " & TypeDeParent.ToString & " = " & cf.NomCouche & " N Somme Moyenne Variance Std Min Max CentreX = 150 CentreY = 100 ;" & vbCrLf
        End Select
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Emits the script counterpart of SetEtiquettes: select the active layer by quoted name, then
    ''' set its label variable.
    ''' </summary>
    Public Sub GenereSyntaxeSETETIQUETTES(ByVal Nomvar As String)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub
        Dim Syntaxe As String
        Syntaxe = "Proc COUCHEMSH ;" & vbCrLf
        ' Select Couche
        Syntaxe = Syntaxe & "  Select Couche = '" & cf.NomCouche & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "  SetEtiquettes Var = '" & Nomvar & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Same block layout as the label and value generators, with a SetID line that names the
    ''' identifier variable.
    ''' </summary>
    Public Sub GenereSyntaxeSETID(ByVal Nomvar As String)
        Dim cf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub
        Dim Syntaxe As String
        Syntaxe = "Proc COUCHEMSH ;" & vbCrLf
        ' Select Couche
        Syntaxe = Syntaxe & "  Select Couche = '" & cf.NomCouche & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "  SetID Var = '" & Nomvar & "' ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Identical to GenereSyntaxeAJOUTERCOUCHE except for the IsFondCarte flag, which marks the
    ''' opened file as the base map. The NomCouche clause is written only when a name is given.
    ''' </summary>
    Public Sub GenereSyntaxeFONDDECARTE(ByVal Fichier As String, ByVal NomCouche As String)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        If NomCouche <> "" Then
            Syntaxe = Syntaxe & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier)) & "' NomCouche = '" & NomCouche & "' IsFondCarte ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier)) & "' IsFondCarte ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    Public Sub GenereSyntaxeAJOUTERCOUCHE(ByVal Fichier As String, ByVal NomCouche As String)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        If NomCouche <> "" Then
            Syntaxe = Syntaxe & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier)) & "' NomCouche = '" & NomCouche & "' ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier)) & "' ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' The map itself is selected with "Select Carte". Any other category selects a layer by its
    ''' quoted group name.
    ''' </summary>
    Public Sub GenereSyntaxeACTIVERCOUCHE(ByVal TP As TypeDeParent, ByVal NomGroupe As String)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Syntaxe = Syntaxe & "  Select Carte ;" & vbCrLf
            Case Else
                Syntaxe = Syntaxe & "  Select Couche = '" & NomGroupe & "' ;" & vbCrLf
        End Select
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        ' Affiche
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Records a legend move to Left and Top. This overload always closes the line with " ;".
    ''' </summary>
    Public Sub GenereSyntaxeDEPLACEMENTLEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal x As Integer, ByVal Y As Integer)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Syntaxe = Syntaxe & "  Legende Carte Left = " & x.ToString & " Top = " & Y.ToString & " ;" & vbCrLf
            Case Else
                Syntaxe = Syntaxe & "  Legende " & TP.ToString & " = " & Nomcouche & " Left = " & x.ToString & " Top = " & Y.ToString & " ;" & vbCrLf
        End Select
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' When both flags are true, IsGroupe takes priority and IsDiagramme is not written. When
    ''' neither is set, the line simply closes with " ;".
    ''' </summary>
    Public Sub GenereSyntaxeDEPLACEMENTLEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal x As Integer, ByVal Y As Integer, ByVal IsGroupe As Boolean, ByVal IsDiagramme As Boolean)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Syntaxe = Syntaxe & "  Legende Carte Left = " & x.ToString & " Top = " & Y.ToString
            Case Else
                Syntaxe = Syntaxe & "  Legende " & TP.ToString & " = " & Nomcouche & " Left = " & x.ToString & " Top = " & Y.ToString
        End Select
        If IsGroupe Then
            Syntaxe = Syntaxe & " IsGroupe ;" & vbCrLf
        ElseIf IsDiagramme Then
            Syntaxe = Syntaxe & " IsDiagramme ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & " ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Records the frame size, writing x as Width and Y as Height.
    ''' </summary>
    Public Sub GenereSyntaxeTAILLECADRE(ByVal x As Integer, ByVal Y As Integer)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  TailleCadre Width = " & x.ToString & " Height = " & Y.ToString & " ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' The IsAdjust keyword is appended only when Adjust is true. Otherwise the statement just
    ''' ends.
    ''' </summary>
    Public Sub GenereSyntaxePOSITIONCARTE(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Adjust As Boolean)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  PositionCarte Left = " & Left.ToString & " Top = " & Top.ToString & " Width = " & Width.ToString & " Height = " & Height.ToString
        If Adjust Then
            Syntaxe = Syntaxe & " IsAdjust ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & " ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Records a report move by its Id, written as CentreX and CentreY. The map-level form omits
    ''' the layer name.
    ''' </summary>
    Public Sub GenereSyntaxeDEPLACEMENTRAPPORT(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal IDRapport As String, ByVal x As Integer, ByVal Y As Integer)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Syntaxe = Syntaxe & "  RapportStat Carte Id = " & IDRapport & " CentreX = " & x.ToString & " CentreY = " & Y.ToString & " ;" & vbCrLf
            Case Else
                Syntaxe = Syntaxe & "  RapportStat " & TP.ToString & " = " & Nomcouche & " Id = " & IDRapport & " CentreX = " & x.ToString & " CentreY = " & Y.ToString & " ;" & vbCrLf
        End Select
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' The unit, angle and coordinate settings are written by enum member name through ToString.
    ''' NoTransform is written when IsTransform is False, so the keyword has the opposite sense of
    ''' the parameter.
    ''' </summary>
    Public Sub GenereSyntaxeSETPROJECTION(ByVal ProjDest As Integer, ByVal U As GeoProjections.IProjection.UniteLongueur, ByVal A As GeoProjections.IProjection.UniteAngle, ByVal Coord As GeoProjections.IProjection.TypeCoordonnees, ByVal IsTransform As Boolean)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  SetProjection Id = " & ProjDest.ToString & " Unite = " & U.ToString & " Angle = " & A.ToString & " Coordonnees = " & Coord.ToString
        If IsTransform = False Then
            Syntaxe = Syntaxe & " NoTransform ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & " ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' NoRedraw comes before the save line. Here the file name keeps its extension
    ''' (Get_Librairie_Dot_Nom_FromFile), and Typ is appended as given after the quoted name.
    ''' </summary>
    Public Sub GenereSyntaxeSAVE(ByVal Fichier As String, ByVal Typ As String, ByVal IsAvecPoints As Boolean)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  NoRedraw ;" & vbCrLf
        Syntaxe = Syntaxe & "  Sauver Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fichier)) & "' " & Typ & " ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' Opens a file with the MIC keyword. As in the save block, the library.name form keeps the
    ''' file extension.
    ''' </summary>
    Public Sub GenereSyntaxeOUVREMIC(ByVal Fichier As String)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement(Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fichier)) & "' MIC ;" & vbCrLf
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

    ''' <summary>
    ''' The schema name is read from the factory passed in, not from the selected layer. The block
    ''' has no Select Couche line, so it applies to whatever layer the script has last selected.
    ''' </summary>
    Public Sub GenereSyntaxeSCHEMACOULEUR(ByVal IA As Couches.MyCoucheFactory, ByVal Inverse As Boolean)
        Dim Syntaxe As String = ""
        Syntaxe = Syntaxe & "Proc COUCHEMSH ;" & vbCrLf
        Syntaxe = Syntaxe & "  SchemaCouleurs Schema = " & IA.SchemaDeCouleurs
        If Inverse Then
            Syntaxe = Syntaxe & " Inverse ;" & vbCrLf
        Else
            Syntaxe = Syntaxe & " ;" & vbCrLf
        End If
        Syntaxe = Syntaxe & "Finproc ;" & vbCrLf & vbCrLf
        If Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(Syntaxe)
    End Sub

#End Region

End Class
