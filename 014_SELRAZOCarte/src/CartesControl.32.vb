' Turns interactive map edits into replayable script text and handles keyboard shortcuts on the
' map panel. The Set methods and CreerRapportStatistique act on the group chosen in mPanelDC: its
' type comes from ListeGroupe, its name from NomGroupe, or from the selected attributable,
' rapportable or labellable object. They apply the change to mCarte, then redraw and invalidate
' panel P; SetEtiquettes, CreerRapportStatistique and SetValeurVar first call their GenereSyntaxe
' method, so the script text is produced before the change. Each GenereSyntaxe method builds one
' or more "Proc ... ; ... Finproc ;" blocks and hands them to onAffichePGM only when
' CONFIG.CARTE.IsGenereCodePGM is set. File-based syntaxes name a file through a library,
' declaring and erasing a temporary _TEMP1 library when the file's folder has none registered.
Imports System.IO
Imports System.Text
Imports SELRAZO.geodesie
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections.IProjection
Imports SELRAZO.Data.Déclaration
Imports SELRAZO.String
Imports SELRAZO.Maths
Imports SELRAZO.IOFichier
Imports SELRAZO.Utilities
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Vecteur
Imports SELRAZO.Carte.Couches.Objets
Imports SELRAZO.Carte.Couches.Voronoi
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Recouvrement
Imports SELRAZO.Carte.Couches.Recouvrement.BinaryOperationImageEffect
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Vecteur.Symbologie
Imports SELRAZO.Carte.Couches.Vecteur.Opacite
Imports SELRAZO.Carte.Couches.Voronoi.RenduVoronoiTriant
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Layout
Imports SELRAZO.Carte.Base.Interfaces
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Isolignes
Imports SELRAZO.Carte.Fonctions.ModesRemplissagePalette
Imports SELRAZO.Carte.Fonctions.ModesDiscretisation
Imports SELRAZO.Carte.Fonctions.ModesUniteDensite
Imports SELRAZO.Carte.Fonctions.TypeTailleSymboles
Imports SELRAZO.Math.FunctionsProvider
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Stat
Imports SELRAZO.Maths.ArrayExtensions

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Déclaration des variables"

#End Region
#Region "INTERFACE CARTO ENVOI DES SYNTAXES POUR RECREER L'APPLICATION"


    ''' <summary>
    ''' Modification de variables
    ''' </summary>
    ''' <param name="NomVar"></param>
    ''' <remarks></remarks>
    Public Sub SetIDDESTVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent
        ' The group type is parsed case-insensitively from the text of mPanelDC.ListeGroupe.
        ' Enum.Parse throws ArgumentException if that text names no TypeDeParent member, so the
        ' list must hold enum member names.
        TP = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        Select Case TP
            Case TypeDeParent.Flux
                Dim F As MyFlux
                ' The flux set is looked up by the name shown in NomGroupe. The Nothing test below
                ' stops the work when the lookup yields no set.
                F = mCarte.mFlux.Item(mPanelDC.NomGroupe.Text)
                If Not F Is Nothing Then
                    ' And does not short-circuit, so both tests always run. Nothing happens for an
                    ' empty flux set or one whose TaSELRAZO is Nothing.
                    If F.Count > 0 And Not F.TaSELRAZO Is Nothing Then
                        ' An unknown variable name is ignored silently. Otherwise its index in
                        ' Vars goes to SetIDDestIndex with the set's current TypeDeFluDEST and
                        ' GRDEST, so only the destination variable changes.
                        If F.Vars.VariableExiste(NomVar) Then
                            Dim Indice As Integer
                            Indice = F.Vars.IndiceVariable(NomVar)
                            F.SetIDDestIndex(Indice, F.TypeDeFluDEST, F.GRDEST)
                            ' Two progress steps are announced, and the flux layer and then the
                            ' final bitmap are redrawn. onFinProgress closes the progress display
                            ' before the panel is repainted.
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
            ' A network group gets the same existence and variable checks, but only the
            ' destination node index is set. This branch starts no progress display and no redraw.
            Case TypeDeParent.Reseau
                Dim R As MyReseaux
                R = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)

                If Not R Is Nothing Then
                    If R.Count > 0 And Not R.TaSELRAZO Is Nothing Then
                        If R.Vars.VariableExiste(NomVar) Then

                            Dim Indice As Integer
                            Indice = R.Vars.IndiceVariable(NomVar)
                            R.SetNoeudDestIndex(Indice)

                        End If

                    End If
                End If


        End Select


    End Sub
    Public Sub SetEtiquettes(ByVal Var As MyVariable)
        If mCarte Is Nothing Then Exit Sub

        Dim tp As TypeDeParent
        Dim Et As Base.Divers.IEtiquettable

        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        ' The target comes from GetIEtiquettable. When it yields Nothing, no syntax is generated
        ' and no labels are added.
        Et = GetIEtiquettable()

        If Not Et Is Nothing Then

            ' The script line is produced before the labels change. The labels are then registered
            ' in mCarte.mEtiquettes and drawn by the object itself. After that they are merged
            ' into the final bitmap and the panel is repainted.
            GenereSyntaxeSETETIQUETTES(Var.Nom)
            mCarte.mEtiquettes.AddEtiquettes(Et, Var)
            Et.RedrawEtiquettes()
            mCarte.RedrawBMPFinal()
            P.Invalidate()

        End If


    End Sub
    Public Sub CreerRapportStatistique(ByVal Var As MyVariable)
        If mCarte Is Nothing Then Exit Sub
        Dim tp As TypeDeParent
        Dim Ra As Base.Divers.IRapportable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        ' Only a selected object that can carry a report is used; otherwise the call does nothing.
        Ra = GetIRapportableSelected()

        If Not Ra Is Nothing Then
            GenereSyntaxeRAPPORTSTAT(Var.Nom)
            ' The report is centred at 150, 100. GenereSyntaxeRAPPORTSTAT writes these same
            ' constants as CentreX and CentreY, so both places must change together for a replayed
            ' script to match the screen.
            Ra.SetRapportStatistique(Var, 150, 100, True)
        End If


    End Sub
    Public Sub SetValeurVar(ByVal NomVar As String)

        If mCarte Is Nothing Then Exit Sub

        ' An empty name stops here, before parsing or script generation. In Visual Basic a Nothing
        ' string also compares equal to "", so it stops too.
        If NomVar = "" Then Exit Sub

        Dim tp As TypeDeParent
        Dim At As Base.Divers.IAttributable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        At = GetIAttributableSelected()

        If Not At Is Nothing Then

            ' The SetVarAnalyse script line is emitted first, and then the selected object
            ' receives the variable.
            GenereSyntaxeSETVALEURVAR(NomVar)

            At.SetValeurVar(NomVar, True, True)

        End If

    End Sub

    Public Sub SetCategorieVar(ByVal NomVar As String)

        If mCarte Is Nothing Then Exit Sub

        If NomVar = "" Then Exit Sub

        Dim tp As TypeDeParent
        Dim At As Base.Divers.IAttributable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        At = GetIAttributableSelected()

        If Not At Is Nothing Then

            ' Unlike SetValeurVar, no script line is generated when the category variable is set.
            At.SetCategorieVar(NomVar, True, True)

        End If

    End Sub

    Public Sub SetSupprimeVar(ByVal NomVar As String)

        If mCarte Is Nothing Then Exit Sub


        Dim At As Base.Divers.IAttributable
        ' There is no empty-name check here; the name goes straight to the selected object's
        ' SetSupprimeVar.
        At = GetIAttributableSelected()
        If Not At Is Nothing Then
            At.SetSupprimeVar(NomVar, True)
        End If

    End Sub


    ''' <summary>
    ''' Only records that Ctrl is down; the shortcuts themselves run on key release in
    ''' CartesControl_KeyUp. Every key reaching this handler is marked handled.
    ''' </summary>
    Private Sub CartesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
        e.Handled = True
    End Sub

    Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If mCarte Is Nothing Then Exit Sub

        Dim Txt As Base.Divers.IAttributable
        ' The selected attributable object is fetched once and used by the Ctrl+A and legend-graph
        ' branches; it may be Nothing.
        Txt = GetIAttributableSelected()

        ' Releasing Ctrl clears the flag. Each shortcut branch also clears it, and only a Ctrl
        ' key-down sets it again.
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.A Then

            If Not Txt Is Nothing Then

                ' Ctrl+A selects every element of the selected object and applies that selection.
                ' It then repaints and updates the menus for the object's parent type.
                SetSelectionIAttributable(Txt.SelectALL)
                P.Invalidate()
                SetMenuSelection(Txt.TypeParent)

            End If
            IsControlPressed = False

        ElseIf IsControlPressed And e.KeyCode = Keys.C Then

            ' Ctrl+C copies the selection's properties and Ctrl+V pastes them. Focus then returns
            ' to this control, which is brought to the front.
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

            Dim Pt As Point
            ' Delete acts on what lies under the mouse, using the cursor position in P's client
            ' coordinates. Only the first matching case runs, in this order: edited inset, edited
            ' image, statistical report, graph, legend graph of the selected object, edited
            ' objects.
            Pt = P.PointToClient(Control.MousePosition)

            If mMode = ModificationMode.ModifieEncart Then

                If mSelEncart IsNot Nothing Then
                    If MsgBox("Voulez-vous supprimer l'encart " & mSelEncart.Calque & " ?", MsgBoxStyle.YesNo, "Suppression") = MsgBoxResult.Yes Then

                        ' FilesID is reset and filled with the inset's current and original screen
                        ' rectangles before the inset is removed, while those bounds can still be
                        ' read. These rectangles are recorded for the partial redraw that follows.
                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                        mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)

                        mCarte.mEncart.Remove(mSelEncart.Calque)

                        ' The selection is dropped and the mode returns to Normal, so later clicks
                        ' and keys no longer target the removed inset.
                        mSelEncart = Nothing

                        mMode = ModificationMode.Normal

                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()

                    End If
                End If


            ElseIf mMode = ModificationMode.ModifieImage Then

                ' An image follows the same pattern: its bounds are recorded, it is removed under
                ' its Calque key, and the edit mode ends.
                If onImage IsNot Nothing Then

                    If MsgBox("Voulez-vous supprimer l'image " & onImage.FullPath & " ?", MsgBoxStyle.YesNo, "Suppression") = MsgBoxResult.Yes Then


                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(onImage.Bounds)

                        mCarte.mImages.Remove(onImage.Calque)

                        onImage = Nothing

                        mMode = ModificationMode.Normal

                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()

                    End If

                End If

            ElseIf mCarte.IsOnRapport(Pt.X, Pt.Y) Then

                Dim r As Couches.Rapports.MyRapportStatistique
                ' The report is fetched with the same coordinates that IsOnRapport just tested,
                ' and its ID goes into the confirmation text.
                r = mCarte.mRapportStat.GetRapport(Pt.X, Pt.Y)

                If MsgBox(Lang.GetString("CarteControl.Message98") & r.ID & " ?", MsgBoxStyle.YesNo, Lang.GetString("CarteControl.Message99")) = MsgBoxResult.Yes Then

                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(r.GetBounds)

                    mCarte.mRapportStat.Remove(r.ID)

                    ' The wait cursor is shown only while the partial redraw runs.
                    P.Cursor = Cursors.WaitCursor
                    mCarte.RedrawBMPFinalPartiel()
                    P.Cursor = Cursors.Default
                    P.Invalidate()

                End If

            ElseIf mCarte.mGraphiques.IsOnGraph(Pt.X, Pt.Y) Then

                Dim g As Couches.Graphiques.MyGraphique
                ' Graphs follow the same pattern as reports: the graph under the cursor is found,
                ' its bounds are recorded, and it is removed by ID after confirmation.
                g = mCarte.mGraphiques.GetGraph(Pt.X, Pt.Y)

                If MsgBox(Lang.GetString("CarteControl.Message98") & g.ID & " ?", MsgBoxStyle.YesNo, Lang.GetString("CarteControl.Message99")) = MsgBoxResult.Yes Then

                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(g.GetBounds)

                    mCarte.mGraphiques.Remove(g.ID)

                    P.Cursor = Cursors.WaitCursor
                    mCarte.RedrawBMPFinalPartiel()
                    P.Cursor = Cursors.Default
                    P.Invalidate()

                End If

            ElseIf IsOnGraph(Txt, Pt.X, Pt.Y) Then

                ' A legend graph is only hidden, and without confirmation. Both the legend and
                ' graph rectangles are recorded, the dock manager redraws the graph, and then the
                ' partial redraw runs.
                Txt.Intervals.mGraphLegend.IsAffiche = False

                P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(Txt.Intervals.mLegends.GetBounds)

                mCarte.AddFilesID(Txt.Intervals.mGraphLegend.GetBounds)

                mCarte.mDockManager.Redraw(mCarte, Txt.Intervals.mGraphLegend)

                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()

            ElseIf mMode = ModificationMode.ModifieObjets Then
                If Not mSelObjet Is Nothing Then
                    If MsgBox(Lang.GetString("CarteControl.Message100") & mSelObjet.ID & " ?", MsgBoxStyle.YesNo, "Suppression") = MsgBoxResult.Yes Then

                        Dim Cle As String
                        ' The object's group key is looked up first. In Visual Basic, Cle <>
                        ' Nothing is False both for Nothing and for an empty string, so either one
                        ' leaves the object in place.
                        Cle = mCarte.mObjets.GetCleObjet(mSelObjet)

                        If Cle <> Nothing Then
                            mCarte.mObjets.Item(Cle).Remove(mSelObjet.ID)
                            ' A group left empty by this removal is itself removed from mObjets.
                            ' Object deletion then redraws the objects layer and the whole final
                            ' bitmap, not a partial area.
                            If mCarte.mObjets.Item(Cle).Count = 0 Then
                                mCarte.mObjets.Remove(Cle)
                            End If
                            P.Cursor = Cursors.WaitCursor
                            mCarte.RedrawObjets()
                            mCarte.RedrawBMPFinal()
                            P.Cursor = Cursors.Default
                            P.Invalidate()
                        End If
                    End If
                End If
            End If

        End If
        ' Once mCarte exists, the key is marked handled whichever branch ran, including when none
        ' matched.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Ajout d'une jointure
    ''' </summary>
    ''' <param name="Fichier"></param>
    ''' <param name="NomvarID"></param>
    ''' <remarks></remarks>
    Public Sub GenereSyntaxeJOINTUREFICHIER(ByVal Fichier As String, ByVal NomvarID As String)
        Dim tp As TypeDeParent
        Dim Txt As Base.Divers.IAttributable
        ' Unlike the Set methods, the GenereSyntaxe methods parse the group type case-sensitively.
        ' The ListeGroupe text must therefore match the member's exact casing, or Enum.Parse
        ' throws.
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        ' Script text is produced only when an attributable object is selected.
        Txt = GetIAttributableSelected()
        If Not Txt Is Nothing Then

            Dim Str As String
            Str = ""
            Dim f As FileInfo
            f = New FileInfo(Fichier)
            Dim AjouteLib As Boolean
            AjouteLib = False

            Dim [LIB] As String
            ' A file is written as LIB.name. If its folder is registered in CONFIG.GENERAL.mLibs,
            ' that library's name is used. Otherwise a temporary library _TEMP1 is declared on the
            ' folder before the main block and erased after it.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
                [LIB] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
            Else
                AjouteLib = True
                [LIB] = "_TEMP1"
                Str = "Proc LIB ;" & vbCrLf
                Str = Str & "  Chem " & f.Directory.FullName & " ;" & vbCrLf
                Str = Str & "  Nom _TEMP1 ;" & vbCrLf

                Str = Str & "Finproc ;" & vbCrLf & vbCrLf
            End If

            Str = Str & "Proc COUCHEMSH ;" & vbCrLf
            ' For a file communes.dbf in an unregistered folder and the variable CODE, this line
            ' reads "JointureFichier Fichier = _TEMP1.communes.dbf VarID = CODE ;", between the
            ' blocks that create and erase _TEMP1.
            Str = Str & "  JointureFichier Fichier = " & [LIB] & "." & f.Name & " VarID = " & NomvarID & " ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf & vbCrLf

            If AjouteLib Then
                Str = Str & "Proc LIB ;" & vbCrLf
                Str = Str & "  Nom _TEMP1 ;" & vbCrLf
                Str = Str & "  Efface ;" & vbCrLf
                Str = Str & "Finproc ;" & vbCrLf & vbCrLf
            End If

            ' The text goes to onAffichePGM only when code generation is enabled in the map
            ' configuration; otherwise it is built and dropped.
            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
                onAffichePGM(Str)
            End If
        End If
    End Sub
    Public Sub GenereSyntaxeOUVRELEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal Fichier As String)

        Dim Str As String
        Str = ""
        Dim f As FileInfo
        f = New FileInfo(Fichier)
        Dim AjouteLib As Boolean
        AjouteLib = False

        Dim [LIB] As String
        ' Same library resolution as GenereSyntaxeJOINTUREFICHIER, wrapped around a CARTE block
        ' that attaches a legend file.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
            [LIB] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
        Else
            AjouteLib = True
            [LIB] = "_TEMP1"
            Str = "Proc LIB ;" & vbCrLf
            Str = Str & "  Chem " & f.Directory.FullName & " ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf

            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If

        Str = Str & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Str = Str & "  Legende Carte Fichier = " & [LIB] & "." & f.Name & " ;" & vbCrLf
            Case Else
                ' TP.ToString gives the enum member name. A Flux layer named axes in a registered
                ' library L therefore gives "Legende Flux = axes Fichier = L.file ;", while the
                ' map itself omits the type and layer name.
                Str = Str & "  Legende " & TP.ToString & " = " & Nomcouche & " Fichier = " & [LIB] & "." & f.Name & " ;" & vbCrLf
        End Select
        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If AjouteLib Then
            Str = Str & "Proc LIB ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf
            Str = Str & "  Efface ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub

    ''' <summary>
    ''' Attribue la valeur principale de la variable
    ''' </summary>
    ''' <param name="Nomvar"></param>
    ''' <remarks></remarks>
    Public Sub GenereSyntaxeSETVALEURVAR(ByVal Nomvar As String)
        Dim tp As TypeDeParent
        Dim At As Base.Divers.IAttributable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        At = GetIAttributableSelected()
        If Not At Is Nothing Then

            Dim Str As String
            ' This is a single COUCHEMSH block. It ends with one line break, whereas the
            ' file-based syntaxes end each block with a blank line.
            Str = "Proc COUCHEMSH ;" & vbCrLf
            Str = Str & "  SetVarAnalyse Var = " & Nomvar & " ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf

            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
                onAffichePGM(Str)
            End If
        End If
    End Sub

    Public Sub GenereSyntaxeRAPPORTSTAT(ByVal Nomvar As String)
        Dim tp As TypeDeParent
        Dim R As Base.Divers.IRapportable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        ' Nothing is produced unless an object that can carry a report is selected.
        R = GetIRapportableSelected()
        If Not R Is Nothing Then

            Dim Str As String
            Str = "Proc CARTE ;" & vbCrLf
            Select Case tp
                Case TypeDeParent.Carte
                    ' The statistics list and the centre 150, 100 are fixed and mirror
                    ' CreerRapportStatistique. For the map the line is "RapportStat Var = X Carte
                    ' N Somme ..."; other types add "= layer name" after the type.
                    Str = Str & "  RapportStat Var = " & Nomvar & " " & tp.ToString & " N Somme Moyenne Variance Std Min Max CentreX = 150 CentreY = 100 ;" & vbCrLf
                Case Else
                    Str = Str & "  RapportStat Var = " & Nomvar & " " & tp.ToString & " = " & R.NomCouche & " N Somme Moyenne Variance Std Min Max CentreX = 150 CentreY = 100 ;" & vbCrLf
            End Select

            Str = Str & "Finproc ;" & vbCrLf

            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
                onAffichePGM(Str)
            End If
        End If
    End Sub

    Public Sub GenereSyntaxeSETETIQUETTES(ByVal Nomvar As String)
        Dim tp As TypeDeParent
        Dim At As Base.Divers.IAttributable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        At = GetIAttributableSelected()
        If Not At Is Nothing Then

            Dim Str As String
            Str = "Proc COUCHEMSH ;" & vbCrLf
            ' This has the same shape as GenereSyntaxeSETVALEURVAR, with the SetEtiquettes
            ' keyword.
            Str = Str & "  SetEtiquettes Var = " & Nomvar & " ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf

            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
                onAffichePGM(Str)
            End If
        End If
    End Sub

    Public Sub GenereSyntaxeSETID(ByVal Nomvar As String)
        Dim tp As TypeDeParent
        Dim At As Base.Divers.IAttributable
        tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        At = GetIAttributableSelected()
        If Not At Is Nothing Then

            Dim Str As String
            Str = "Proc COUCHEMSH ;" & vbCrLf
            ' This has the same shape again, with the SetID keyword.
            Str = Str & "  SetID Var = " & Nomvar & " ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf

            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
                onAffichePGM(Str)
            End If
        End If
    End Sub

    Public Sub GenereSyntaxeFONDDECARTE(ByVal Fichier As String, ByVal NomCouche As String)
        Dim Str As String
        Str = ""

        Dim f As FileInfo
        f = New FileInfo(Fichier)
        Dim AjouteLib As Boolean
        AjouteLib = False

        Dim [LIB] As String
        ' The file reference uses the same library resolution, including the temporary _TEMP1
        ' library when the folder is not registered.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
            [LIB] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
        Else
            AjouteLib = True
            [LIB] = "_TEMP1"
            Str = "Proc LIB ;" & vbCrLf
            Str = Str & "  Chem " & f.Directory.FullName & " ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf

            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If


        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        If NomCouche <> "" Then
            ' The LIB.name reference passes through SetEchappement and is single-quoted.
            ' IsFondCarte is the only difference from GenereSyntaxeAJOUTERCOUCHE. An empty
            ' NomCouche omits the NomCouche clause.
            Str = Str & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement([LIB] & "." & f.Name) & "' NomCouche = '" & NomCouche & "' IsFondCarte ;" & vbCrLf
        Else
            Str = Str & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement([LIB] & "." & f.Name) & "' IsFondCarte ;" & vbCrLf
        End If

        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If AjouteLib Then
            Str = Str & "Proc LIB ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf
            Str = Str & "  Efface ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If

    End Sub

    Public Sub GenereSyntaxeAJOUTERCOUCHE(ByVal Fichier As String, ByVal NomCouche As String)
        Dim Str As String
        Str = ""

        Dim f As FileInfo
        f = New FileInfo(Fichier)
        Dim AjouteLib As Boolean
        AjouteLib = False

        Dim [LIB] As String
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
            [LIB] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
        Else
            AjouteLib = True
            [LIB] = "_TEMP1"
            Str = "Proc LIB ;" & vbCrLf
            Str = Str & "  Chem " & f.Directory.FullName & " ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf

            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If

        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        If NomCouche <> "" Then
            ' This matches GenereSyntaxeFONDDECARTE without the IsFondCarte flag, so the file
            ' opens as an ordinary layer.
            Str = Str & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement([LIB] & "." & f.Name) & "' NomCouche = '" & NomCouche & "' ;" & vbCrLf
        Else
            Str = Str & "  Ouvre Fichier = '" & Config.MyCodeFonctions.SetEchappement([LIB] & "." & f.Name) & "' ;" & vbCrLf
        End If

        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If AjouteLib Then
            Str = Str & "Proc LIB ;" & vbCrLf
            Str = Str & "  Nom _TEMP1 ;" & vbCrLf
            Str = Str & "  Efface ;" & vbCrLf
            Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        End If

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If

    End Sub

    Public Sub GenereSyntaxeACTIVERCOUCHE(ByVal TP As TypeDeParent, ByVal NomGroupe As String)
        Dim Str As String
        Str = ""

        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                ' The map is selected with "Select Carte". Any other type writes its member name
                ' and the group, for example "Select Reseau = routes ;".
                Str = Str & "  Select Carte ;" & vbCrLf
            Case Else
                Str = Str & "  Select " & TP.ToString & " = " & NomGroupe & " ;" & vbCrLf
        End Select

        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub


    Public Sub GenereSyntaxeDEPLACEMENTLEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal x As Integer, ByVal y As Integer)
        Dim Str As String
        Str = ""

        Str = Str & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                ' Coordinates are written as plain integers, for example "Legende Carte Left = 10
                ' Top = 20 ;".
                Str = Str & "  Legende Carte Left = " & x.ToString & " Top = " & y.ToString & " ;" & vbCrLf
            Case Else
                Str = Str & "  Legende " & TP.ToString & " = " & Nomcouche & " Left = " & x.ToString & " Top = " & y.ToString & " ;" & vbCrLf
        End Select
        Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub
    Public Sub GenereSyntaxeDEPLACEMENTLEGENDE(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal x As Integer, ByVal y As Integer, ByVal IsGroupe As Boolean, ByVal IsDiagramme As Boolean)
        Dim Str As String
        Str = ""

        Str = Str & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                Str = Str & "  Legende Carte Left = " & x.ToString & " Top = " & y.ToString
            Case Else
                Str = Str & "  Legende " & TP.ToString & " = " & Nomcouche & " Left = " & x.ToString & " Top = " & y.ToString
        End Select

        ' IsGroupe wins when both flags are set, so IsDiagramme is written only when IsGroupe is
        ' False. For example, TP Carte with x 10, y 20 and IsGroupe gives "Legende Carte Left = 10
        ' Top = 20 IsGroupe ;".
        If IsGroupe Then
            Str = Str & " IsGroupe" & " ;" & vbCrLf
        ElseIf IsDiagramme Then
            Str = Str & " IsDiagramme" & " ;" & vbCrLf
        Else
            Str = Str & " ;" & vbCrLf
        End If

        Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub


    Public Sub GenereSyntaxeTAILLECADRE(ByVal x As Integer, ByVal y As Integer)
        Dim Str As String
        Str = ""

        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        ' For a frame of 800 by 600 this writes "TailleCadre Width = 800 Height = 600 ;".
        Str = Str & "  TailleCadre Width = " & x.ToString & " Height = " & y.ToString & " ;" & vbCrLf

        Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub

    Public Sub GenereSyntaxePOSITIONCARTE(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Adjust As Boolean)
        Dim Str As String
        Str = ""

        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        Str = Str & "  PositionCarte Left = " & Left.ToString & " Top = " & Top.ToString & " Width = " & Width.ToString & " Height = " & Height.ToString
        ' IsAdjust is appended only when Adjust is True; otherwise the statement closes right
        ' after Height.
        If Adjust Then
            Str = Str & " IsAdjust ;" & vbCrLf
        Else
            Str = Str & " ;" & vbCrLf
        End If
        Str = Str & "Finproc ;" & vbCrLf & vbCrLf
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If
    End Sub

    Public Sub GenereSyntaxeDEPLACEMENTRAPPORT(ByVal TP As TypeDeParent, ByVal Nomcouche As String, ByVal IDRapport As String, ByVal x As Integer, ByVal y As Integer)
        Dim Str As String
        Str = ""

        Str = Str & "Proc CARTE ;" & vbCrLf
        Select Case TP
            Case TypeDeParent.Carte
                ' The report is identified by its ID and moved to the new centre. The map form
                ' omits the layer name, and other types write "Type = layer" before Id.
                Str = Str & "  RapportStat Carte Id = " & IDRapport & " CentreX = " & x.ToString & " CentreY = " & y.ToString & " ;" & vbCrLf
            Case Else
                Str = Str & "  RapportStat " & TP.ToString & " = " & Nomcouche & " Id = " & IDRapport & " CentreX = " & x.ToString & " CentreY = " & y.ToString & " ;" & vbCrLf
        End Select
        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If


    End Sub

    Public Sub GenereSyntaxeSETPROJECTION(ByVal ProjDest As Integer, ByVal U As UniteLongueur, ByVal A As UniteAngle, ByVal Coord As TypeCoordonnees, ByVal IsTransform As Boolean)

        Dim Str As String
        Str = ""

        Str = Str & "Proc COUCHEMSH ;" & vbCrLf
        ' ProjDest is written as the projection Id, and the unit, angle and coordinate enums are
        ' written by member name.
        Str = Str & "  SetProjection Id = " & ProjDest.ToString & " Unite = " & U.ToString & " Angle = " & A.ToString & " Coordonnees = " & Coord.ToString
        ' NoTransform is appended when IsTransform is False, so ProjDest 2 without transformation
        ' ends the line with "Coordonnees = ... NoTransform ;".
        If Not IsTransform Then
            Str = Str & " NoTransform ;" & vbCrLf
        Else
            Str = Str & " ;" & vbCrLf
        End If
        Str = Str & "Finproc ;" & vbCrLf & vbCrLf

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(Str)
        End If

    End Sub


#End Region

End Class
