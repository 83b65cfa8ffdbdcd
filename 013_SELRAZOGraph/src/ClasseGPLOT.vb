' Runs the options of a graph procedure against a GraphControl. SetProcOptions walks the options
' in execution order, and ExecuteOption hands each one to a Gestion handler chosen by the prefix
' of its name. The handlers share state, so the order of options matters. SELECT, SERIES,
' LABELAXE, GRILLEX, GRILLEY and TITRE set the current item in ISer or ILab, which PUCES, BARRES,
' TEXTE and the others then edit. Ta holds the current table, and mMinX..mMaxY hold the scale
' bounds that the first series fixes. A MyErreurException stops the run after a redraw, while a
' MyAttentionException is only logged. Grouped statistics and sorts are produced by raising
' Compile with generated procedure code and then reading its output table from a temporary file.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Symboles

Partial Public Class ClasseGPLOT

    ''' <summary>
    ''' Control that every handler acts on: its current Graph, the collection of graphs GraphCollec,
    ''' and the panel P that is invalidated to repaint.
    ''' </summary>
    Public mGR As GraphControl
    Private mP As MyProc
    ''' <summary>
    ''' Cleared by the NOREDRAW option and never set back by this class, so every later ReDraw done
    ''' by SetProcOptions is skipped for the rest of the instance. The panel is still invalidated.
    ''' </summary>
    Private IsRedessine As Boolean = True
    ''' <summary>
    ''' Item that later options edit. It is set by SELECT, SERIES, LABELAXE, GRILLEX and GRILLEY,
    ''' and cleared by TITRE and CLEAR. Handlers such as PUCES or BARRES reject the option when it
    ''' is Nothing.
    ''' </summary>
    Private ISer As ISerie
    ''' <summary>
    ''' Title label set by TITRE. TEXTE and TEXTEBACK check it before ISer, so while it is set they
    ''' edit the title's text rather than a series font.
    ''' </summary>
    Private ILab As ILabel

    ''' <summary>
    ''' Not raised by the code in this class.
    ''' </summary>
    Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)
    ''' <summary>
    ''' Carries every log line. The helpers below add the "NOTE:" or "ATTENTION:" prefix and a tab
    ''' where needed.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Raised with generated procedure code; this class always passes True for Silent and Forced.
    ''' The temporary TabOut file is checked right after the event is raised, so a handler must have
    ''' written it by the time RaiseEvent returns.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    Private mGrFic As String
    Private Pars As New ClasseParseur
    ''' <summary>
    ''' Scale bounds that MINMAX or the first series fill. They count as set only when
    ''' mMinX&lt;&gt;mMaxX and mMinY&lt;&gt;mMaxY. All four start at zero, so bounds are computed
    ''' automatically until both axes have a non-zero span.
    ''' </summary>
    Private mMinX, mMinY, mMaxX, mMaxY As Single
    ''' <summary>
    ''' Working copies used by the GestionMinMax overload that takes variable names, before they are
    ''' copied into mMinX..mMaxY.
    ''' </summary>
    Private MaxX, MinX, MaxY, MinY As Single

    ''' <summary>
    ''' Fatal error of an option. SetProcOptions redraws, then rethrows its message as an
    ''' InvalidCastException, which ends the run. The constructor that takes an option puts the
    ''' option name on one "ERREUR:" line and the message on a second one.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    ''' <summary>
    ''' Non-fatal warning. SetProcOptions logs its message and goes on with the next option.
    ''' Throwing it still leaves the current handler, so any steps after the throw are skipped.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    'Pour la constitution des groupes
    Private mError As String
    ''' <summary>
    ''' Current data table used for every variable lookup. It starts as a new, empty MyTable and is
    ''' replaced when a SERIES option's TABLE argument resolves to an existing file. Otherwise it
    ''' persists across options.
    ''' </summary>
    Private Ta As New MyTable
    ''' <summary>
    ''' Text backing the integer GraphID property, converted with CInt and CStr on each access.
    ''' </summary>
    Private GraID As String

    Public Sub New(ByVal Gr As GraphControl)
        mGR = Gr
    End Sub

    Property GraphID() As Integer
        Get
            Return CInt(GraID)
        End Get
        Set(ByVal Value As Integer)
            GraID = CStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' Main entry point. It logs the start time, links the current graph to the control, and runs
    ''' options 1 to GetNbLignesMultipleExecution in execution order. Each option runs inside its
    ''' own Try, so a warning affects only that option. Finally it redraws (unless NOREDRAW was
    ''' seen), invalidates the panel and logs the elapsed time.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)

        mP = P
        Dim L As MyOption

        'Déclarations pour calcul TEMPS
        Dim t, t2 As DateTime
        t = Now
        Dim Dt As TimeSpan

        'Mes calculs de temps
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc GRAPH, " & t.ToLongDateString _
                  & " " & t.ToLongTimeString)
        onInfoLog("")

        ' Binds the graph back to its control before any option can draw or save it. Without a
        ' graph this step and all final repaints are skipped.
        If Not mGR.Graph Is Nothing Then
            'Initialise le GRAF
            mGR.Graph.setGraphControl(mGR)
        End If

        'Execute toutes les lignes de l'exécuteur 
        For i As Integer = 1 To mP.GetNbLignesMultipleExecution
            ' Options are numbered from 1 in execution order, which can differ from their order in
            ' the source text.
            L = mP.GetItemByExecutionOrder(i)
            Try
                ExecuteOption(L)
                'Boucle avec une erreur qui ferme tout
            Catch err As MyErreurException
                ' Shows whatever the options already run have built, then rethrows as an
                ' InvalidCastException with the same message. The caller therefore receives a
                ' single exception type both for option errors and for unexpected failures, and
                ' the loop ends at the failing option.
                If Not mGR.Graph Is Nothing Then
                    If IsRedessine Then
                        mGR.Graph.ReDraw()
                    End If
                    mGR.P.Invalidate()
                End If
                Throw New InvalidCastException(err.Message)
                'Boucle avec une erreur qui continue
            Catch err As MyAttentionException
                ' The warning text already carries the option name and "Le traitement continue".
                ' The loop then carries on with the next option.
                onInfoLog(err.Message)
            Catch ex As Exception
                If Not mGR.Graph Is Nothing Then
                    If IsRedessine Then
                        mGR.Graph.ReDraw()
                    End If
                    mGR.P.Invalidate()
                End If
                Throw New InvalidCastException(ex.Message)
            End Try
        Next

        ' Normal end of the run: a single repaint after all options, unless NOREDRAW turned
        ' redrawing off.
        If Not mGR.Graph Is Nothing Then
            If IsRedessine Then
                mGR.Graph.ReDraw()
            End If
            mGR.P.Invalidate()
        End If

        'Affiche le temps écoulé pour le calcul 
        Dt = DateTime.Now.Subtract(t)

        onInfoLog("")
        ' Dt is the time from the start stamp t to now, and FormatIntervalTemps turns it into
        ' display text.
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc GRAPH, le traitement a pris : " _
                  & m_Declarations.FormatIntervalTemps(Dt))
        onInfoLog("")

    End Sub

    ''' <summary>
    ''' Dispatches on the start of the option name, testing in a fixed order. Names that extend
    ''' another one are tested first: SERIESBACK and SERIESLEGEND before SERIES, RADARBACK before
    ''' RADAR, TEXTEBACK before TEXTE. Without that order, SERIESBACK would fall into GestionISERIE.
    ''' A name matching no prefix is ignored without a message.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)

        ' An option the parser did not mark as initialised is rejected before dispatch, and this
        ' stops the whole run.
        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If

        If Op.Nom.StartsWith("MINMAX") Then
            GestionMinMax(Op)
        ElseIf Op.Nom.StartsWith("CLEAR") Then
            GestionCLEAR(Op)
        ElseIf Op.Nom.StartsWith("GRAPH") Then
            GestionGRAPH(Op)
        ElseIf Op.Nom.StartsWith("CADRE") Then
            GestionCADRE(Op)
        ElseIf Op.Nom.StartsWith("ARRIEREPLAN") Then
            GestionARRIEREPLAN(Op)
        ElseIf Op.Nom.StartsWith("SELECT") Then
            GestionSELECT(Op)
        ElseIf Op.Nom.StartsWith("SERIESBACK") Then
            ' Must stay ahead of the SERIES test below, since "SERIESBACK".StartsWith("SERIES") is
            ' true.
            GestionSERIESBACK(Op)
        ElseIf Op.Nom.StartsWith("SERIESLEGEND") Then
            GestionSERIESLEGEND(Op)
        ElseIf Op.Nom.StartsWith("SERIES") Then
            GestionISERIE(Op)
        ElseIf Op.Nom.StartsWith("LABELAXE") Then
            ' LABELAXE goes through GestionISERIE first. For label-axe types with no data
            ' arguments, that call returns quietly when FROM with TO, REFVALUE or ISAUTO is given,
            ' and throws otherwise. GestionLABELAXE then builds or edits the axe item.
            GestionISERIE(Op)
            GestionLABELAXE(Op)
        ElseIf Op.Nom.StartsWith("PUCES") Then
            GestionIPUCE(Op)
        ElseIf Op.Nom.StartsWith("POINTS") Then
            GestionPOINTS(Op)
        ElseIf Op.Nom.StartsWith("CERCLES") Then
            GestionCERCLES(Op)
        ElseIf Op.Nom.StartsWith("BARRES") Then
            GestionBARRES(Op)
        ElseIf Op.Nom.StartsWith("SLICE") Then
            GestionSLICE(Op)
        ElseIf Op.Nom.StartsWith("PIE") Then
            GestionPIE(Op)
        ElseIf Op.Nom.StartsWith("SPLINES") Then
            GestionSPLINES(Op)
        ElseIf Op.Nom.StartsWith("RADARBACK") Then
            GestionRADARBACK(Op)
        ElseIf Op.Nom.StartsWith("RADAR") Then
            GestionRADAR(Op)
        ElseIf Op.Nom.StartsWith("TITRE") Then
            GestionTITRE(Op)
        ElseIf Op.Nom.StartsWith("TEXTEBACK") Then
            GestionTEXTEBACK(Op)
        ElseIf Op.Nom.StartsWith("TEXTE") Then
            GestionTEXTE(Op)
        ElseIf Op.Nom.StartsWith("GRILLEX") Then
            GestionGRILLEX(Op)
        ElseIf Op.Nom.StartsWith("GRILLEY") Then
            GestionGRILLEY(Op)
        ElseIf Op.Nom.StartsWith("NOREDRAW") Then
            GestionNOREDRAW(Op)
        ElseIf Op.Nom.StartsWith("SAVEAS") Then
            GestionSAVEAS(Op)
        End If

    End Sub

    ''' <summary>
    ''' Exports the current graph once per format flag present: BMP, JPG, GIF, TIFF, PNG and MMG
    ''' each add one file. The lists mmm and lll stay parallel, so index i gives the extension and
    ''' its ImageFormat together. For example, FICHIER "OUT.carte" with PNG and MMG writes carte.png
    ''' and carte.mmg into the folder of library OUT.
    ''' </summary>
    Private Sub GestionSAVEAS(ByVal Op As MyOption)

        Dim F As MyArg = Op.Args("FICHIER")
        Dim W As MyArg = Op.Args("WIDTH")
        Dim H As MyArg = Op.Args("HEIGHT")

        If F.IsInit Then

            Dim Fic As String
            Dim Fx As String
            Dim Nom As String
            ' The part before the first dot is a library key looked up in CONFIG.GENERAL.mLibs;
            ' the part after it becomes the file name.
            Fic = Op.Args("FICHIER").GetString("")
            Fx = Fic.Substring(0, Fic.IndexOf("."))
            Nom = Fic.Substring(Fic.IndexOf(".") + 1)

            Dim lll As System.Collections.ArrayList
            Dim mmm As System.Collections.ArrayList
            lll = New Collections.ArrayList
            mmm = New Collections.ArrayList

            If Op.Args("BMP").IsInit Then
                mmm.Add(".BMP")
                lll.Add(Imaging.ImageFormat.Bmp)
            End If
            If Op.Args("JPG").IsInit Then
                mmm.Add(".JPG")
                lll.Add(Imaging.ImageFormat.Jpeg)
            End If
            If Op.Args("GIF").IsInit Then
                mmm.Add(".GIF")
                lll.Add(Imaging.ImageFormat.Gif)
            End If
            If Op.Args("TIFF").IsInit Then
                mmm.Add(".TIFF")
                lll.Add(Imaging.ImageFormat.Tiff)
            End If
            If Op.Args("PNG").IsInit Then
                mmm.Add(".PNG")
                lll.Add(Imaging.ImageFormat.Png)
            End If
            If Op.Args("MMG").IsInit Then
                mmm.Add(".MMG")
                ' MMG has no ImageFormat, so Nothing is added to keep lll aligned with mmm.
                lll.Add(Nothing)
            End If

            For i As Integer = 0 To mmm.Count - 1

                Dim mask As String = CStr(mmm(i))

                ' The extension is lower-cased for the file written, while the upper-case mask is
                ' kept for the tests below.
                Dim Fic2 As String = IO.Path.Combine(Déclarations.CONFIG.GENERAL.mLibs(Fx), Nom & mask.ToLower)

                If mask = ".BMP" _
                Or mask = ".JPG" _
                Or mask = ".GIF" _
                Or mask = ".TIFF" _
                Or mask = ".PNG" Then

                    Dim nn As Imaging.ImageFormat = CType(lll(i), Imaging.ImageFormat)


                    ' A custom size needs both WIDTH and HEIGHT; otherwise SaveBMP uses its own
                    ' default size. The values are converted to Int16, so a size above 32767
                    ' raises OverflowException, which the option loop turns into a fatal error.
                    If W.IsInit And H.IsInit Then
                        mGR.Graph.SaveBMP(Fic2, nn, CType(W.GetInteger(mGR.Graph.BMP_WIDTH), Int16), CType(H.GetInteger(mGR.Graph.BMP_HEIGHT), Int16))
                    Else
                        mGR.Graph.SaveBMP(Fic2, nn)
                    End If

                ElseIf mask = ".MMG" Then
                    ' The native file is saved after a forced redraw, even when NOREDRAW is set,
                    ' so it reflects every option run so far.
                    mGR.Graph.ReDraw()
                    mGR.P.Invalidate()
                    mGR.Graph.SaveAs(Fic2)
                End If

                ' Logs the name the user wrote (library.name plus extension) rather than the
                ' resolved path.
                onInfoLogNOTE("Exportation vers " & Fx & "." & Nom & mask.ToLower())

            Next

        End If

    End Sub

    Private Sub GestionNOREDRAW(ByVal Op As MyOption)
        If Op.IsInit Then
            ' Only sets the flag; the graph is left as it is.
            IsRedessine = False
        End If
    End Sub

    ''' <summary>
    ''' Arguments are checked in precedence order FICHIER, then ID with DELETE, then ID alone, then
    ''' NEW. Only the first match acts, so NEW is ignored when ID is given.
    ''' </summary>
    Private Sub GestionGRAPH(ByVal Op As MyOption)
        Dim ID As MyArg = Op.Args("ID")
        Dim C As MyArg = Op.Args("NEW")
        Dim D As MyArg = Op.Args("DELETE")
        Dim F As MyArg = Op.Args("FICHIER")

        If F.IsInit Then

            Dim Fic As String = F.GetString("")
            ' The name is resolved to a path with the ".mmg" extension before its existence is
            ' tested. A missing file is a fatal error.
            Fic = RenvoiFichier(Fic, ".mmg", False)
            'Chargement du fichier
            If IO.File.Exists(Fic) Then
                mGR.OuvrirGraph(Fic)
            Else
                'Erreur
                Throw New MyErreurException("Le fichier " & F.GetString("") & " n'existe pas.", Op)
            End If

        ElseIf ID.IsInit And D.IsInit Then

            ' ID is a zero-based index into GraphCollec. An index past the end makes DELETE do
            ' nothing. After a removal the last remaining graph becomes current, and if none is
            ' left a new empty graph is created, so the control always keeps a current graph.
            Dim i As Integer = ID.GetInteger(0)
            If i < mGR.GraphCollec.Count Then
                mGR.GraphCollec.Item(i).Dispose()
                mGR.GraphCollec.Remove(i)
                If mGR.GraphCollec.Count > 0 Then
                    mGR.Graph = mGR.GraphCollec.Item(mGR.GraphCollec.Count - 1)
                Else
                    mGR.NouveauGraph()
                End If
            End If

        ElseIf ID.IsInit Then

            Dim i As Integer = ID.GetInteger(0)
            ' Unlike DELETE, selecting an index past the end is a fatal error.
            If i < mGR.GraphCollec.Count Then
                mGR.Graph = mGR.GraphCollec.Item(i)
            Else
                Throw New MyErreurException("Le graph N°" & i.ToString & " n'existe pas.", Op)
            End If

        ElseIf C.IsInit Then

            ' Creates a fresh graph, which becomes the control's current graph.
            mGR.NouveauGraph()

        End If

    End Sub

    ''' <summary>
    ''' Makes an existing group the current series. TYPE is parsed with ignoreCase False, so it must
    ''' match the enum name's case, unlike SERIES which ignores case. GROUPE is required. ILab is
    ''' left as it was, and TEXTE and TEXTEBACK check ILab first.
    ''' </summary>
    Private Sub GestionSELECT(ByVal Op As MyOption)
        Dim GROUPE As MyArg
        Dim TYPE As MyArg = Op.Args("TYPE")

        If Not TYPE.IsInit Then
            Throw New MyErreurException("Vous devez sélectionner un type de série.", Op)
        End If

        Dim T As IGraphItem.TypeItem
        Try
            ' Enum.Parse also accepts a number in text form, so TYPE "3" picks the member whose
            ' value is 3. Any failure is reported as an invalid series type.
            T = CInt([Enum].Parse(GetType(IGraphItem.TypeItem), TYPE.GetString(""), False))
        Catch ex As Exception
            Throw New MyErreurException("Le type de série " & TYPE.GetString("") & " n'est pas valide.", Op)
        End Try

        GROUPE = Op.Args("GROUPE")
        If GROUPE.IsInit Then
            If mGR.Graph.mItems.GroupeExiste(T, GROUPE.GetInteger(0)) Then
                ISer = CType(mGR.Graph.mItems.GetGraphItem(T, GROUPE.GetInteger(0)), ISerie)
            Else
                Throw New MyErreurException("Les " & T.ToString _
                                            & " N°" & GROUPE.GetInteger(0).ToString & " n'existent pas.", Op)
            End If
        Else
            Throw New MyErreurException("Vous devez choisir un N° de groupe pour les items " & T.ToString & ".", Op)
        End If

    End Sub

    Private Sub GestionSERIESBACK(ByVal Op As MyOption)

        Dim Se As ISerie = ISer
        If Se Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        ' The background is read from the option's arguments, with the current background as the
        ' default for anything not given.
        Se.ArrierePlan = MyBackground.GetFromOption(Op, Se.ArrierePlan, True)

        'SCHEMAS!
        ISer.IsSchema = Op.Args("ISSCHEMA").IsInit
        ' The current schema name is the default, so leaving SCHEMA out keeps the schema and only
        ' ISSCHEMA decides whether it is used. A SCHEMA name not registered in MySchemaCouleurs
        ' turns the schema off even when ISSCHEMA is present.
        If MySchemaCouleurs.Instance.ContainsKey(Op.Args("SCHEMA").GetString(Se.Schema.Nom)) Then
            ISer.Schema = MySchemaCouleurs.Instance.Item(Op.Args("SCHEMA").GetString(Se.Schema.Nom))
        Else
            ISer.IsSchema = False
        End If

    End Sub

    ''' <summary>
    ''' Legend of the selected series: a named style (NOM), then the same settings as the legend
    ''' syntax of MyLegend.GetSyntaxeCOUCHEMSH. Each one keeps its value when its argument is absent;
    ''' ISLEGENDE shows the legend.
    ''' </summary>
    Private Sub GestionSERIESLEGEND(ByVal Op As MyOption)

        ' Checked before ISer.Legende is read, so that a missing selection gives a clear message
        ' rather than a null reference.
        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If
        Dim Leg As MyLegend = ISer.Legende
        ' The named style is applied first, so the explicit arguments below override its values.
        If MyLegend.NomExist(Op.Args("NOM").GetString("")) Then
            Leg.GetProprietesFromOpen(MyLegend.Open(Op.Args("NOM").GetString("")))
        End If
        If MyTextes.Instance.ContainsKey(Op.Args("TEXTENOM").GetString("")) Then
            ' A clone of the registered text style is stored, so later edits to this legend's text
            ' do not change the shared entry.
            Leg.Texte = CType(MyTextes.Instance.Item(Op.Args("TEXTENOM").GetString("")).Clone, MyTexte)
        End If
        Leg.IsLegende = Op.Args("ISLEGENDE").IsInit
        Leg.mPosition = New Point(Op.Args("X").GetInteger(Leg.mPosition.X), Op.Args("Y").GetInteger(Leg.mPosition.Y))
        Leg.mSizePuce = New Size(Op.Args("LARGEURPUCE").GetInteger(Leg.mSizePuce.Width), Op.Args("HAUTEURPUCE").GetInteger(Leg.mSizePuce.Height))
        Leg.mEspacePuce = CShort(Op.Args("ESPACEPUCE").GetInteger(Leg.mEspacePuce))
        ' Both margin points pack two values: left margin in X and right in Y here, top in X and
        ' bottom in Y on the next line.
        Leg.mMargeGaucheDroite = New Point(Op.Args("LEFTMARGE").GetInteger(Leg.mMargeGaucheDroite.X), Op.Args("RIGHTMARGE").GetInteger(Leg.mMargeGaucheDroite.Y))
        Leg.mMargeHautBas = New Point(Op.Args("TOPMARGE").GetInteger(Leg.mMargeHautBas.X), Op.Args("BOTTOMMARGE").GetInteger(Leg.mMargeHautBas.Y))

    End Sub

    Private Sub GestionTEXTEBACK(ByVal Op As MyOption)

        If ISer Is Nothing And ILab Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        Dim TX As MyTexte
        ' The target is chosen in this order: ILab's text if a title is selected, else the series'
        ' abscissa font when ISABSCISSE is present, else its value font.
        If ILab IsNot Nothing Then
            TX = ILab.Texte
        ElseIf Op.Args("ISABSCISSE").IsInit Then
            TX = ISer.PoliceAbscisses
        Else
            TX = ISer.PoliceValeurs
        End If
        ' The background is edited on the object the series or label already holds.
        TX.Back = MyBackground.GetFromOption(Op, TX.Back, True)

    End Sub

    ''' <summary>
    ''' Sets the scale from the data of the first series. Nothing is computed when both axes already
    ''' have non-zero spans, or when the graph already holds an ISerie item (checked before this
    ''' series is added). The Y range is the lowest minimum and highest maximum over the VARS
    ''' variables. The X range comes from VARX, or from record positions 1..N for types that allow a
    ''' non-numeric X. Slice, pie and radar types replace these ranges with symmetric ones.
    ''' </summary>
    Private Sub GestionMinMaxSerie(ByVal Op As MyOption, ByVal L As ISerie, ByVal TItem As IGraphItem.TypeItem)

        Dim GRO As MyArg = Op.Args("GROUPBY")
        Dim VS As MyArg = Op.Args("VARS")
        Dim VX As MyArg = Op.Args("VARX")

        Dim Var As String = VX.GetString("")

        'Récupère les indices des variables
        Dim i, j As Integer
        Dim nom As String
        Dim indi() As Integer
        Dim Src() As String
        Dim celib As String
        Dim Vg As String
        Dim InitGroup As Boolean

        ' Read before the calling SERIES adds its item, so it reports whether an earlier series
        ' exists.
        InitGroup = mGR.Graph.HasISerieItem

        Dim Liste As String = VS.GetString("")
        ' Every name in the comma list must exist in Ta and be numeric; the first failure stops
        ' the run.
        Src = Liste.Split(",")
        ReDim indi(Src.Length - 1)
        For i = 0 To Src.Length - 1
            If Ta.VariablesAttributs.VariableExiste(Src(i)) Then
                If MyVariable.IsTypeNumeric(([Ta].VariablesAttributs.Variable(Src(i)).mType)) Then
                    indi(i) = Ta.VariablesAttributs.IndiceVariable(CStr(Src(i)))
                Else
                    Throw New MyErreurException("La variable " & Src(i) & " de l'argument VAR doit être de type numérique.", Op)
                End If
            Else
                Throw New MyErreurException("La variable " & Src(i) & " de l'argument VAR n'appartient pas à la table " & [Ta].Fichier & ".", Op)
            End If
        Next
        'Récupère l'indice de la variable de libellés de Groupe
        Dim g As Integer = -1
        Dim NewVar As String = ""
        ' A value above -1 is taken as "VARX found in Ta". The branches below use record positions
        ' when it is not found.
        Dim x5 As Integer = Ta.VariablesAttributs.IndiceVariable(Var)

        'Calcul des éventuels groupes
        If Not ((mMinX <> mMaxX) And (mMinY <> mMaxY)) And Not InitGroup Then
            ' Reached when the bounds are not fully set. For example, after MINMAX XMIN 0 XMAX 100
            ' alone the Y span is still 0..0, so all four bounds are recomputed here and the given
            ' X bounds are replaced.
            If GRO.IsInit Then
                Vg = ""
                Vg = GRO.GetString("")
                If Not [Ta].VariablesAttributs.VariableExiste(Vg) Then
                    Throw New MyErreurException("La variable " & Vg & " de l'argument GROUPBY n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
                ' GROUPBY path: a STAT procedure writes the Max and Min of VARX into a temporary
                ' table. Its values are read back, and the temporary file is deleted.
                celib = GetFreeFile("TEMP", "StatGraph", ".selrazo")
                Dim x, x1 As Double
                x = 0
                x1 = 0
                If x5 > -1 And (MyVariable.IsTypeNumeric(Ta.VariablesAttributs.Variable(Var).mType)) Then
                    ' The table is written as library.name without extension, the form that the
                    ' generated procedure text expects.
                    NewVar = "Proc STAT ; Table " & Get_Librairie_Dot_Nom_FromFileWithOutExtension(Ta.Fichier) & " ;"
                    NewVar = NewVar & "Var " & Var & " ; Fonctions Max Min ; TabOut " & _
                    Get_Librairie_Dot_Nom_FromFileWithOutExtension(celib) & "; Finproc ;"
                    onCompile(NewVar, True, True)
                    If IO.File.Exists(celib) Then
                        Dim tabFgroupe As New MyTable
                        tabFgroupe.Fichier = celib
                        x1 = CDbl(tabFgroupe.MaxVar(Var))
                        x = CDbl(tabFgroupe.MinVar(Var))
                        tabFgroupe.CloseTable()
                        IO.File.Delete(celib)
                    Else
                        Throw New MyErreurException("Un problème de calcul de groupe est survenu, vérifiez les types de variables.", Op)
                    End If
                Else
                    ' Lines, splines, circles and points need a numeric X. Other types fall back
                    ' to the record positions 1 to Ta.N.
                    If TItem = IGraphItem.TypeItem.Ligne _
                    Or TItem = IGraphItem.TypeItem.Spline _
                    Or TItem = IGraphItem.TypeItem.Cercle _
                    Or TItem = IGraphItem.TypeItem.Point Then
                        Throw New MyErreurException("Vous devez définir une variable d'abscisse numérique pour le type " & TItem.ToString & ".", Op)
                    Else
                        x1 = Ta.N
                        x = 1
                    End If
                End If
                ' Starting from the extreme doubles lets the first variable's minimum and maximum
                ' replace them directly.
                Dim ymin As Double = Double.MaxValue
                Dim ymax As Double = Double.MinValue
                ' A slice or a pie gets a square box of 1.1 times its radius on both axes: radius
                ' 100 gives -110..110 for X and Y.
                If TItem = IGraphItem.TypeItem.Slice Or TItem = IGraphItem.TypeItem.Pie Then
                    ' L is reached late-bound here, so the object passed in must expose Rayon.
                    ymax = CType(L, Object).Rayon * 1.1
                    ymin = -(CType(L, Object).Rayon * 1.1)
                    x1 = CType(L, Object).Rayon * 1.1
                    x = -(CType(L, Object).Rayon * 1.1)
                Else
                    'VALEURS MIN MAX
                    For j = 0 To Src.Length - 1
                        'Ajoute la série         
                        Dim S As MyVariable = Ta.VariablesAttributs.Variable(Src(j))
                        Dim ys As Double = CDbl(Ta.MinVar(Src(j)))
                        Dim ysup As Double = CDbl(Ta.MaxVar(Src(j)))
                        If ys < ymin Then
                            ymin = ys
                        End If
                        If ysup > ymax Then
                            ymax = ysup
                        End If
                    Next
                End If
                ' On this path a radar copies its Y range onto X unchanged. For example, values
                ' from 2 to 40 give 2..40 on both axes.
                If TItem = IGraphItem.TypeItem.Radar Then
                    x = ymin
                    x1 = ymax
                End If
                ' Storing the bounds makes them count as set, so later series skip this whole
                ' computation.
                mMinX = CType(x, Single)
                mMaxX = CType(x1, Single)
                mMinY = CType(ymin, Single)
                mMaxY = CType(ymax, Single)
                mGR.Graph.InitMinMax(x, ymin, x1, ymax)
            Else
                ' Path without GROUPBY: the X range is read straight from Ta's minimum and maximum
                ' of VARX, with no temporary table.
                Dim xmin, xmax, ymin, ymax As Double
                xmin = 0
                xmax = 0
                'CALCUL UNIQUEMENT SUR ABSCISSE
                'Récupère les min max automatiques de l'abscisse
                If x5 > -1 Then
                    ' A non-numeric VARX is accepted only for types that can use record positions.
                    If MyVariable.IsTypeNumeric(Ta.VariablesAttributs.Variable(Var).mType) Then
                        Dim x1, x As Double
                        x = CDbl([Ta].MinVar(Var))
                        x1 = CDbl([Ta].MaxVar(Var))
                        xmin = CDbl(x)
                        xmax = CDbl(x1)
                    Else
                        If TItem = IGraphItem.TypeItem.Ligne _
                        Or TItem = IGraphItem.TypeItem.Spline _
                        Or TItem = IGraphItem.TypeItem.Cercle _
                        Or TItem = IGraphItem.TypeItem.Point Then
                            Throw New MyErreurException("Vous devez définir une variable d'abscisse numérique pour le type " & TItem.ToString & ".", Op)
                        Else
                            xmin = 1
                            xmax = Ta.N
                        End If
                    End If
                Else
                    If TItem = IGraphItem.TypeItem.Ligne _
                    Or TItem = IGraphItem.TypeItem.Spline _
                    Or TItem = IGraphItem.TypeItem.Cercle _
                    Or TItem = IGraphItem.TypeItem.Point Then
                        Throw New MyErreurException("Vous devez définir une variable d'abscisse numérique pour le type " & TItem.ToString & ".", Op)
                    Else
                        xmin = 1
                        xmax = Ta.N
                    End If
                End If
                'GESTION DES MINMAX
                ymin = Double.MaxValue
                ymax = Double.MinValue
                ' Same square box as on the GROUPBY path: a radius of 100 gives -110..110 on both
                ' axes.
                If TItem = IGraphItem.TypeItem.Slice Or TItem = IGraphItem.TypeItem.Pie Then
                    ymax = CType(L, Object).Rayon * 1.1
                    ymin = -(CType(L, Object).Rayon * 1.1)
                    xmax = CType(L, Object).Rayon * 1.1
                    xmin = -(CType(L, Object).Rayon * 1.1)
                Else
                    'VALEURS MIN MAX
                    For j = 0 To Src.Length - 1
                        'Ajoute la série         
                        Dim S As MyVariable = Ta.VariablesAttributs.Variable(Src(j))
                        Dim ys As Double = CDbl([Ta].MinVar(Src(j)))
                        Dim ysup As Double = CDbl([Ta].MaxVar(Src(j)))
                        If ys < ymin Then
                            ymin = ys
                        End If
                        If ysup > ymax Then
                            ymax = ysup
                        End If
                    Next
                End If
                'Rajout RADAR
                If TItem = IGraphItem.TypeItem.Radar Then
                    ' Here a radar gets a square, symmetric box padded by 10 percent. For example,
                    ' a highest value of 50 gives -55..55 on both axes, and the lowest value is
                    ' ignored.
                    ymax = 1.1 * ymax
                    ymin = -ymax
                    xmin = ymin
                    xmax = ymax
                End If
                mMinX = CType(xmin, Single)
                mMaxX = CType(xmax, Single)
                mMinY = CType(ymin, Single)
                mMaxY = CType(ymax, Single)
                mGR.Graph.InitMinMax(xmin, ymin, xmax, ymax)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds or refills a series and makes it current. The data comes either from table variables
    ''' (VARS, with optional VARX, VARLABEL, VARBOUNDS and GROUPBY) or from literal comma lists
    ''' (YVALUES and the others). A label-axe type may come with neither when LABELAXE will supply
    ''' its values. A new series is added to the graph; one reached through GROUPE is not added
    ''' again.
    ''' </summary>
    Private Sub GestionISERIE(ByVal Op As MyOption)

        Dim FROM As MyArg
        Dim TO_ As MyArg
        Dim [STEP] As MyArg
        Dim NEWGROUP As Boolean

        Dim T As MyArg = Op.Args("TYPE")
        If Not T.IsInit Then
            Throw New MyErreurException("Vous devez sélectionner un type de série.", Op)
        End If

        Dim Typ As IGraphItem.TypeItem

        Try
            ' TYPE is parsed ignoring case, so "barre" and "Barre" pick the same member.
            Typ = CInt([Enum].Parse(GetType(IGraphItem.TypeItem), Op.Args("TYPE").Texte, True))
        Catch ex As Exception
            Throw New MyErreurException("Le type de série " & Op.Args("TYPE").Texte & " n'est pas valide.", Op)
        End Try

        Dim TBL As MyArg = Op.Args("TABLE")
        Dim Var As MyArg = Op.Args("VARS")
        Dim VX As MyArg = Op.Args("VARX")
        Dim VL As MyArg = Op.Args("VARLABEL")
        Dim VB As MyArg = Op.Args("VARBOUNDS")
        Dim GRO As MyArg = Op.Args("GROUPBY")
        Dim XV As MyArg = Op.Args("XVALUES")
        Dim YV As MyArg = Op.Args("YVALUES")
        Dim Y2 As MyArg = Op.Args("YVALUES2")
        Dim Y3 As MyArg = Op.Args("YVALUES3")
        Dim LV As MyArg = Op.Args("LABELVALUES")
        Dim BV As MyArg = Op.Args("BOUNDSVALUES")
        Dim GROUPE As MyArg = Op.Args("GROUPE")

        Dim LG As Integer

        'Récupération des sous items à enlever

        NEWGROUP = True
        ' When GROUPE names an existing group, Sei is a clone of that group's item, ISer points at
        ' the item itself, and NEWGROUP becomes False.
        Dim Sei As ISerie
        If GROUPE.IsInit Then
            LG = GROUPE.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(Typ, LG) Then
                Sei = CType(mGR.Graph.mItems.GetGraphItem(Typ, LG).Clone, ISerie)
                ISer = CType(mGR.Graph.mItems.GetGraphItem(Typ, LG), ISerie)
                NEWGROUP = False
            Else
                Throw New MyErreurException("Les " & Typ.ToString _
                                            & " N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            Sei = CType(MyGraph.GetItem(mGR.Graph, Typ), ISerie)
            ' A new series is built from the graph's template item for the type and numbered after
            ' the existing groups. For example, with two Barre groups already present the new one
            ' gets group number 2.
            LG = mGR.Graph.mItems.CountGroupe(Typ)
        End If

        If TBL.IsInit Then
            Dim fi As String
            ' The table name is resolved with the ".selrazo" extension. Ta changes only when the
            ' file exists, and otherwise keeps the previous table.
            fi = RenvoiFichier(TBL.GetString(""), ".selrazo", False)
            If IO.File.Exists(fi) Then
                Ta = New MyTable
                Ta.Fichier = fi
            Else
                'Impossible d'ouvrir le fichier 
            End If
        End If

        Dim Se As ISerie

        If Var.IsInit Then
            'Procédure ajout de séries
            If Ta Is Nothing Then
                ' Ta is created on declaration, so this guard only applies if it was cleared.
                Throw New MyErreurException("Vous devez ouvrir une table avant de définir une variable de série.", Op)
            End If

            Dim Varx As String
            Varx = VX.GetString("")
            If VX.IsInit Then
                If Not [Ta].VariablesAttributs.VariableExiste(Varx) Then
                    Throw New MyErreurException("La variable " & Varx & " de l'argument VARX n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
            End If

            If Var.GetString("") = "" Then
                Throw New MyErreurException("Vous devez définir au moins une variable d'ordonnée avec l'argument VARS avant de créer une série.", Op)
            End If

            ' Each comma-separated name becomes one Y series; for example, VARS "V1,V2" gives two
            ' series. Each name must exist in Ta and be numeric.
            Dim Src() As String = Var.GetString("").Split(",")
            Dim indi() As Integer
            ReDim indi(Src.Length - 1)
            Dim i As Integer
            For i = 0 To Src.Length - 1
                If Not Ta.VariablesAttributs.VariableExiste(Src(i)) Then
                    Throw New MyErreurException("La variable " & Src(i) & " de l'argument VAR n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
                If Not MyVariable.IsTypeNumeric(Ta.VariablesAttributs.Variable(Src(i)).mType) Then
                    Throw New MyErreurException("La variable " & Src(i) & " de l'argument VAR doit être de type numérique.", Op)
                End If
                indi(i) = Ta.VariablesAttributs.IndiceVariable(CStr(Src(i)))
            Next

            Dim VarL As String
            VarL = VL.GetString("")
            If VL.IsInit Then
                If Not [Ta].VariablesAttributs.VariableExiste(VarL) Then
                    Throw New MyErreurException("La variable " & VarL & " de l'argument VARLABEL n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
            End If

            Dim VarB As String
            VarB = VB.GetString("")
            If VB.IsInit Then
                If Not [Ta].VariablesAttributs.VariableExiste(VarB) Then
                    Throw New MyErreurException("La variable " & VarB & " de l'argument VARBOUNDS n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
            End If

            ' The bounds are fixed before the series is built. Sei is passed so that a slice or
            ' pie template supplies its radius.
            GestionMinMaxSerie(Op, Sei, Typ)

            Dim g As Integer = -1
            Dim Vg As String = ""
            Dim NewVar As String = ""
            ' The index of VARX in Ta. It is replaced further down by its index in the sorted
            ' table when GROUPBY is used.
            Dim X4 As Integer = Ta.VariablesAttributs.IndiceVariable(Varx)

            'Calcul des éventuels groupes
            If GRO.IsInit Then
                ' GROUPBY splits each VARS variable into one series per distinct value of the
                ' group variable.
                Vg = ""
                Vg = GRO.GetString("")
                If Not [Ta].VariablesAttributs.VariableExiste(Vg) Then
                    Throw New MyErreurException("La variable " & Vg & " de l'argument GROUPBY n'appartient pas à la table " & [Ta].Fichier & ".", Op)
                End If
                ' A temporary file receives the table sorted by VARX then by the group variable,
                ' and is deleted at the end.
                Dim celib As String = GetFreeFile("TEMP", "StatGraph", ".selrazo")
                Dim tabFgroupe As New MyTable
                If X4 > -1 Then
                    ' The table is written as library.name, the form that the generated Proc Tri
                    ' text expects.
                    NewVar = "Proc Tri ; Table " & Get_Librairie_Dot_Nom_FromFile(Ta.Fichier) & " ;"
                    NewVar = NewVar & "By " & Varx & " " & Vg & " ; TabOut " & _
                    Get_Librairie_Dot_Nom_FromFile(celib) & "; Finproc ;"
                    onCompile(NewVar, True, True)
                    If Not IO.File.Exists(celib) Then
                        Throw New MyErreurException("Un problème de calcul de groupe est survenu, vérifiez les types de variables.", Op)
                    Else
                        tabFgroupe.Fichier = celib
                        X4 = tabFgroupe.VariablesAttributs.IndiceVariable(Varx)
                        Dim toot As Integer
                        For toot = 0 To Src.Length - 1
                            ' The Y column indices are taken from Ta and used on rows of the
                            ' sorted table.
                            indi(toot) = Ta.VariablesAttributs.IndiceVariable(Src(toot))
                        Next
                        ' Column of the group variable in the sorted table; its text on each row
                        ' decides which series the row feeds.
                        g = tabFgroupe.VariablesAttributs.IndiceVariable(Vg)
                    End If
                Else
                    ' Without VARX no sort is run: the group table is Ta's own file and each
                    ' variable is read as a whole column, with the group variable as X.
                    tabFgroupe.Fichier = Ta.Fichier
                End If
                'Lit la table d'entrée
                If X4 > -1 Then
                    ' With VARX, the series is rebuilt row by row from the sorted table, with VARX
                    ' as its X values.
                    If NEWGROUP Then
                        Se = CType(Sei.Clone(), ISerie)
                    Else
                        Se = Sei
                    End If
                    Se.Groupe = LG
                    Se.Series.mSeries.Clear()
                    Se.Series.mX.Clear()
                    Se.Series.mGroup.Clear()
                    ' X values come from the sorted table, so they follow the sort by VARX then
                    ' group.
                    Se.Series.mX = New MySerie([tabFgroupe], Varx, True)
                    Dim mess As New MyVariables
                    Dim StrK As String
                    Dim dico As New Hashtable
                    Dim SL As MySerie
                    Dim j As Integer
                    ' Each row is split into text fields and every VARS value is appended to the
                    ' series of its (variable, group value) pair, created on first sight. For
                    ' example, VARS "CA" with GROUPBY REGION values Nord and Sud gives series
                    ' CA_Nord and CA_Sud, each filled in sorted order.
                    For i = 1 To tabFgroupe.N
                        Dim Ln() As String = tabFgroupe.RecupLigneTexte(i)
                        For j = 0 To indi.Length - 1
                            ' The dictionary key joins the variable and group value, and maps to
                            ' the series name actually used.
                            StrK = Src(j) & "_" & Ln(g)
                            If Not dico.ContainsKey(StrK) Then
                                Dim T2 As MyVariable = tabFgroupe.VariablesAttributs.Variable(Vg)
                                SL = New MySerie
                                ' GetValideVarName turns the text into a valid name kept unique
                                ' within mess. The series label is the raw group value, and its
                                ' type and format come from the group variable.
                                SL.Nom = mess.GetValideVarName(Src(j) & "_", Src(j) & "_" & Ln(g))
                                dico.Add(StrK, SL.Nom)
                                mess.Add(SL.Nom, T2.mType, T2.mFormat, T2.Label)
                                SL.mLibelle = Ln(g)
                                SL.mT = T2.mType
                                SL.mFormat = T2.mFormat
                                Se.Series.mSeries.Add(SL)
                            Else
                                SL = CType(Se.Series.mSeries.Item(CStr(dico.Item(StrK))), MySerie)
                            End If
                            ' The value is appended as text taken from the row.
                            SL.Add(Ln(indi(j)))
                        Next
                    Next
                    [tabFgroupe].CloseTable()
                    mess.Clear()
                    If NEWGROUP Then
                        mGR.Graph.AddItem(Se)
                    End If
                    ISer = Se
                    ILab = Nothing
                Else
                    'PAS DE LIAISON ABSCISSE
                    If NEWGROUP Then
                        ' Column-wise build: X holds the group variable, and each VARS name
                        ' becomes one full-column series.
                        Se = CType(Sei.Clone(), ISerie)
                    Else
                        Se = Sei
                    End If
                    Se.Groupe = LG
                    Se.Series.mSeries.Clear()
                    Se.Series.mGroup.Clear()
                    ' Passing False here, and True for the X series on the VARX path, is the only
                    ' difference between the two MySerie(table, name, flag) calls in this method.
                    Se.Series.mX = New MySerie([tabFgroupe], Vg, False)
                    For i = 0 To Src.Length - 1
                        Se.Series.mSeries.Add(New MySerie([tabFgroupe], Src(i), False))
                    Next
                    If NEWGROUP Then
                        mGR.Graph.AddItem(Se)
                    End If
                    ISer = Se
                    ILab = Nothing
                End If
                ' The temporary file exists only when a sort was run, hence the check before
                ' deleting it.
                If IO.File.Exists(celib) Then
                    IO.File.Delete(celib)
                End If
            Else
                'PAS DE GROUPE
                If NEWGROUP Then
                    ' Without GROUPBY the series does not copy values itself: it records a data
                    ' source (table, Y names, optional X, label and bounds) and loads it through
                    ' GetDataFromDataSource.
                    Se = CType(Sei.Clone(), ISerie)
                Else
                    Se = Sei
                End If

                Se.Groupe = LG
                ' Existing data and source settings are cleared first, so an edited group keeps
                ' nothing from its previous content.
                Se.Series.Clear()
                Se.DataSource.Clear()
                Se.DataSource.Table = Ta
                For i = 0 To Src.Length - 1
                    Se.DataSource.mSeries.Add(Src(i))
                Next

                ' VARX, VARLABEL and VARBOUNDS are recorded only when given; an absent or unknown
                ' VARX leaves the source without X.
                If X4 > -1 Then Se.DataSource.mX = Varx
                If VarL <> "" Then Se.DataSource.mLabel = VarL
                If VarB <> "" Then Se.DataSource.mBounds = VarB

                ' Loads the values named by the data source into the series.
                Se.Series.GetDataFromDataSource(Se.DataSource)

                If NEWGROUP Then
                    mGR.Graph.AddItem(Se)
                End If
                ISer = Se
                ILab = Nothing
            End If

        ElseIf YV.IsInit Then

            ' Literal data path. Each list is comma-separated, so commas cannot also serve as
            ' decimal marks inside values.
            Dim Src() As String = YV.GetString("").Split(",")
            Dim i As Integer
            For i = 0 To Src.Length - 1
                ' Points are replaced by commas before IsNumeric, matching a comma-decimal
                ' culture. For example, "10,12.5,8" gives three values, with "12.5" tested as
                ' "12,5". A single non-numeric Y value is fatal.
                If Not IsNumeric(Src(i).Replace(".", ",")) Then
                    Throw New MyErreurException("Le valeurs de YValues doivent être numériques.", Op)
                End If
            Next
            If Y2.IsInit Then
                Src = Y2.GetString("").Split(",")
                For i = 0 To Src.Length - 1
                    If Not IsNumeric(Src(i).Replace(".", ",")) Then
                        Throw New MyErreurException("Le valeurs de YValues2 doivent être numériques.", Op)
                    End If
                Next
            End If
            If Y3.IsInit Then
                Src = Y3.GetString("").Split(",")
                For i = 0 To Src.Length - 1
                    If Not IsNumeric(Src(i).Replace(".", ",")) Then
                        Throw New MyErreurException("Le valeurs de YValues3 doivent être numériques.", Op)
                    End If
                Next
            End If

            ' X defaults to Double. Any non-numeric XVALUES entry makes the whole X series text
            ' (type C) rather than an error.
            Dim XT As MyVariable.TypeDeVariable = MyVariable.TypeDeVariable.[Double]
            If XV.IsInit Then
                Src = XV.GetString("").Split(",")
                ' XVALUES and BOUNDSVALUES must have as many entries as YVALUES; LABELVALUES has
                ' no count check.
                If Src.Length <> YV.GetString("").Split(",").Length Then
                    Throw New MyErreurException("Le nombre de données XValues et YValues doit être identique.", Op)
                End If
                For i = 0 To Src.Length - 1
                    If Not IsNumeric(Src(i).Replace(".", ",")) Then
                        XT = MyVariable.TypeDeVariable.C
                    End If
                Next
            End If

            ' Labels follow the same rule as X: they stay Double unless any entry is non-numeric.
            Dim LT As MyVariable.TypeDeVariable = MyVariable.TypeDeVariable.[Double]
            If LV.IsInit Then
                Src = LV.GetString("").Split(",")
                For i = 0 To Src.Length - 1
                    If Not IsNumeric(Src(i).Replace(".", ",")) Then
                        LT = MyVariable.TypeDeVariable.C
                    End If
                Next
            End If
            ' Unlike X and labels, a non-numeric bound is a fatal error.
            If BV.IsInit Then
                Src = BV.GetString("").Split(",")
                If Src.Length <> YV.GetString("").Split(",").Length Then
                    Throw New MyErreurException("Le nombre de données BoundsValues et YValues doit être identique.", Op)
                End If
                For i = 0 To Src.Length - 1
                    If Not IsNumeric(Src(i).Replace(".", ",")) Then
                        Throw New MyErreurException("Les données de l'option BOUNDSVALUES doivent être numériques.", Op)
                    End If
                Next
            End If
            ' Cleared and refilled the same way whether the series is new or an existing group.
            If NEWGROUP Then
                Se = CType(Sei.Clone(), ISerie)
            Else
                Se = Sei
            End If
            Se.Groupe = LG
            Se.DataSource.Clear()
            Se.Series.mSeries.Clear()
            Se.Series.mX.Clear()
            Se.Series.mGroup.Clear()
            ' Up to three fixed Y series, Serie_1 to Serie_3, each with format "0.00".
            Se.Series.mSeries.Add(New MySerie("Serie_1", MyVariable.TypeDeVariable.[Double], "0.00", "", YV.GetString("")))
            If Y2.IsInit = True Then
                Se.Series.mSeries.Add(New MySerie("Serie_2", MyVariable.TypeDeVariable.[Double], "0.00", "", Y2.GetString("")))
            End If
            If Y3.IsInit = True Then
                Se.Series.mSeries.Add(New MySerie("Serie_3", MyVariable.TypeDeVariable.[Double], "0.00", "", Y3.GetString("")))
            End If
            If XV.IsInit = True Then
                Se.Series.mX = New MySerie("X", XT, "0.00", "", XV.GetString(""))
            End If
            If LV.IsInit = True Then
                Se.Series.mLabel = New MySerie("LABEL", LT, "0.00", "", LV.GetString(""))
            End If
            If BV.IsInit = True Then
                Se.Series.mBounds = New MySerie("BOUNDS", MyVariable.TypeDeVariable.[Double], "0.00", "", BV.GetString(""))
            End If
            If NEWGROUP Then
                mGR.Graph.AddItem(Se)
            End If
            ISer = Se
            ILab = Nothing

        Else
            ' Label axes may come without data. VB gives And priority over Or, so the test is
            ' (FROM and TO) or REFVALUE or ISAUTO; any one of these makes the method return
            ' without error.
            If Typ = IGraphItem.TypeItem.LabelAbscisse _
            Or Typ = IGraphItem.TypeItem.LabelOrdonnee Then

                Dim Ai As MyArg = Op.Args("ISAUTO")
                Dim RV As MyArg = Op.Args("REFVALUE")
                FROM = Op.Args("FROM")
                TO_ = Op.Args("TO")
                [STEP] = Op.Args("STEP")

                If FROM.IsInit And TO_.IsInit Or RV.IsInit Or Ai.IsInit Then
                    Exit Sub
                End If

            End If
            ' Any other type without VARS or YVALUES is a fatal error.
            Throw New MyErreurException("Vous devez définir des coordonnées, soit par l'argument VAR soit par les arguments GROUPBYVALUES ou X1,Y1,RAYON,ANGLE1 et ANGLE2.", Op)
        End If

    End Sub

    ''' <summary>
    ''' Builds or edits the value axe of a label-axe item. With ISAUTO the graph computes labels
    ''' from NINTERVALS. Otherwise the values come from XVALUES, YVALUES or a FROM/TO range stepped
    ''' numerically or by date unit. A new item is added to the graph only on the FROM/TO path.
    ''' </summary>
    Private Sub GestionLABELAXE(ByVal Op As MyOption)

        Dim FROM As MyArg
        Dim TO_ As MyArg
        Dim [STEP] As MyArg
        Dim NEWGROUP As Boolean

        Dim T As MyArg = Op.Args("TYPE")
        If Not T.IsInit Then
            Throw New MyErreurException("Vous devez sélectionner un type de série.", Op)
        End If

        Dim Typ As IGraphItem.TypeItem
        Try
            ' TYPE is parsed against ILabelAxe.TypeLabel but stored as an IGraphItem.TypeItem
            ' through CInt. The two enums are matched by their numeric values.
            Typ = CInt([Enum].Parse(GetType(ILabelAxe.TypeLabel), Op.Args("TYPE").Texte, True))
        Catch ex As Exception
            Throw New MyErreurException("Le type " & Op.Args("TYPE").Texte & " n'est pas valide avec l'option LABELAXE.", Op)
        End Try

        Dim GROUPE As MyArg = Op.Args("GROUPE")

        Dim LG As Integer
        'Récupération des sous items à enlever

        NEWGROUP = True
        Dim Sei As ISerie

        ' Same group rule as GestionISERIE: an existing group is edited on a clone, and a new item
        ' comes from the graph's template.
        If GROUPE.IsInit Then
            LG = GROUPE.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(Typ, LG) Then
                Sei = CType(mGR.Graph.mItems.GetGraphItem(Typ, LG).Clone, ISerie)
                ISer = CType(mGR.Graph.mItems.GetGraphItem(Typ, LG), ISerie)
                NEWGROUP = False
            Else
                Throw New MyErreurException("Les " & Typ.ToString _
                                            & " N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            Sei = CType(MyGraph.GetItem(mGR.Graph, Typ), ISerie)
            LG = mGR.Graph.mItems.CountGroupe(Typ)
        End If

        Dim D1 As Boolean = True
        Dim Se As ISerie
        If NEWGROUP Then
            Se = CType(Sei.Clone(), ISerie)
        Else
            Se = Sei
        End If
        ' REFVALUE keeps the current reference value when absent.
        CType(Se, ILabelAxe).RefValue = Op.Args("REFVALUE").GetNumber(CType(Se, ILabelAxe).RefValue)

        D1 = Op.Args("ISAUTO").IsInit

        ' Defaults to five intervals when NINTERVALS is absent; it is used only by the automatic
        ' path.
        Dim Nint As Integer = Op.Args("NINTERVALS").GetInteger(5)

        'GESTION DES VALEURS
        If D1 Then
            ' The reference value and interval count are passed to the graph, which fills the
            ' labels itself.
            mGR.Graph.SetAutomatiqueLabelAxe(CType(Se, ILabelAxe), Nint, CType(Se, ILabelAxe).RefValue)
            If NEWGROUP Then
                ISer = Se
                ILab = Nothing
            End If
        Else
            Dim FO As MyArg = Op.Args("FORMAT")
            FROM = Op.Args("FROM")
            TO_ = Op.Args("TO")
            [STEP] = Op.Args("STEP")
            Dim XV As MyArg = Op.Args("XVALUES")
            Dim YV As MyArg = Op.Args("YVALUES")
            Dim MyS As MySerie
            ' The axe's value series is edited in place and forced to Double, with name VALUES and
            ' FORMAT defaulting to its current format.
            MyS = CType(Se, ILabelAxe).Values
            MyS.Nom = "VALUES"
            MyS.Format = FO.GetString(MyS.Format)
            MyS.Type = MyVariable.TypeDeVariable.[Double]

            ' Precedence is XVALUES, then YVALUES, then FROM with TO. The two list forms append
            ' the parsed list to the values already held.
            If XV.IsInit Then
                MyS.AddListe(XV.GetString(""))
            ElseIf YV.IsInit Then
                MyS.AddListe(YV.GetString(""))
            ElseIf FROM.IsInit And TO_.IsInit Then
                Dim TS As ILabelAxe.TypeStep
                Try
                    ' An absent or unknown INTERVAL falls back to Normal, a plain numeric range.
                    TS = CInt([Enum].Parse(GetType(ILabelAxe.TypeStep), Op.Args("INTERVAL").Texte, True))
                Catch ex As Exception
                    TS = ILabelAxe.TypeStep.Normal
                End Try

                MyS.Clear()
                Dim STRF As String
                Dim STRT As String
                Dim STRS As Double
                STRF = FROM.GetString("")
                STRT = TO_.GetString("")
                ' STEP defaults to 1, and for date units it counts that unit.
                STRS = [STEP].GetNumber(1)

                If TS = ILabelAxe.TypeStep.Normal Then
                    If IsNumeric(STRF.Replace(".", ",")) _
                    And IsNumeric(STRT.Replace(".", ",")) Then
                        Dim ValF, ValT, sel As Double
                        ValF = CDbl(STRF.Replace(".", ","))
                        ValT = CDbl(STRT.Replace(".", ","))
                        Dim liste As New Collections.ArrayList
                        ' Numeric range from FROM to TO inclusive. For example, FROM 0 TO 10 STEP
                        ' 2.5 gives 0, 2.5, 5, 7.5 and 10.
                        For sel = ValF To ValT Step STRS
                            MyS.Add(New MyValue(sel.ToString, MyVariable.TypeDeVariable.[Double]))
                        Next
                    Else
                        'ERREUR
                        Throw New MyErreurException("Les valeurs FROM et TO doivent être numériques si l'interval est par défaut à NORMAL.", Op)
                    End If
                Else
                    'TYPE = DATES
                    Dim TD, TF As DateTime
                    ' Both ends must parse as dates. The range is then walked from FROM while not
                    ' past TO.
                    Try
                        TD = DateTime.Parse(STRF)
                        TF = DateTime.Parse(STRT)
                    Catch ex As Exception
                        'PROBLEME PARSING DE DATES
                        Throw New MyErreurException("Les valeurs FROM et TO ne sont pas des dates reconnues.", Op)
                    End Try
                    Dim Tsel As DateTime
                    Tsel = TD
                    While Tsel <= TF
                        ' Each date is stored as its OLE Automation Double, so the axe stays
                        ' numeric. For example, with Heures, STEP 6 and ends one day apart, the
                        ' labels fall at 0, 6, 12, 18 and 24 hours.
                        MyS.Add(New MyValue(Tsel.ToOADate.ToString, MyVariable.TypeDeVariable.[Double]))
                        Select Case TS
                            Case ILabelAxe.TypeStep.Secondes
                                Tsel = Tsel.AddSeconds(STRS)
                            Case ILabelAxe.TypeStep.Minutes
                                Tsel = Tsel.AddMinutes(STRS)
                            Case ILabelAxe.TypeStep.Heures
                                Tsel = Tsel.AddHours(STRS)
                            Case ILabelAxe.TypeStep.Jours
                                Tsel = Tsel.AddDays(STRS)
                            Case ILabelAxe.TypeStep.Mois
                                ' Month and year steps need whole numbers, so STEP is rounded by
                                ' CInt.
                                Tsel = Tsel.AddMonths(CInt(STRS))
                            Case ILabelAxe.TypeStep.Annees
                                Tsel = Tsel.AddYears(CInt(STRS))
                        End Select
                    End While
                End If
                ' Only this FROM/TO path adds a new item to the graph.
                If NEWGROUP Then
                    mGR.Graph.AddItem(Se)
                End If
                ISer = Se
                ILab = Nothing
            Else
                ' For list values, the selection moves to the item only when it belongs to an
                ' existing group.
                If Not NEWGROUP Then
                    ISer = Se
                    ILab = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the markers of the current series, then copies the result onto every other item of the
    ''' same type and group, so the whole group shares one marker.
    ''' </summary>
    Private Sub GestionIPUCE(ByVal Op As MyOption)

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        Dim NP As MyArg = Op.Args("NOPUCE")
        ' A selected item that does not implement IPuceable fails this cast, and the run stops.
        Dim PP As IPuceable = CType(ISer, IPuceable)

        ' NOPUCE only hides the markers; their other settings are left unchanged.
        If NP.IsInit Then
            PP.IsPoint = False
        Else
            PP.IsPoint = True

            ' The named marker style is applied before size, symbol and shape, so those arguments
            ' override it.
            If Op.Args("NOM").IsInit Then
                Dim nom As String = Op.Args("NOM").GetString("")
                If MyPuces.Instance.ContainsKey(nom) Then
                    Dim MM As New MyPuce(nom)
                    If Not MM Is Nothing Then
                        PP.Puce.GetProprietesFromOpen(MM)
                    End If
                End If
            End If

            ' Defaults to 6 by 6, centred on the point. For example, 6 gives Rectangle(-3, -3, 6,
            ' 6). For odd sizes the half size is rounded when converted to Integer, so 5 gives -2.
            Dim L As Integer = Op.Args("LARGEUR").GetInteger(6)
            Dim H As Integer = Op.Args("HAUTEUR").GetInteger(6)
            PP.Puce.Bounds = New Rectangle(-L / 2, -H / 2, L, H)

            If Op.Args("SYMBOLE").IsInit Then

                Dim SY As String = Op.Args("SYMBOLE").GetString("")
                ' The symbol name is resolved with the "mis" extension. A missing file is only a
                ' warning, but it leaves the method before the group copy below.
                SY = RenvoiFichier(SY, "mis", False)
                If IO.File.Exists(SY) Then
                    PP.Puce.Symbol = MySymbole.Open(SY, False)
                    PP.Puce.IsSymbol = True
                Else
                    Throw New MyAttentionException("Le fichier " & SY & " est introuvable.", Op)
                End If

            Else

                ' Without a symbol the marker is drawn as a shape with its own background.
                PP.Puce.IsSymbol = False
                PP.Puce.Back = MyBackground.GetFromOption(Op, PP.Puce.Back, True)
                If Op.Args("PUCE").IsInit Then
                    Dim PU As MyPuce.TypeDePuce
                    Try
                        ' An unknown PUCE name falls back to Carre.
                        PU = [Enum].Parse(GetType(MyPuce.TypeDePuce), Op.Args("PUCE").Texte, True)
                    Catch ex As Exception
                        PU = MyPuce.TypeDePuce.Carre
                    End Try
                    PP.Puce.Puce = PU
                End If
            End If
        End If

        ' Each other item of the same type and group gets its own clone of the marker and the same
        ' visibility; the selected item keeps its own marker object.
        Dim CabGRo As MyGraphItems = mGR.Graph.mItems.GetGraphItems(ISer.Type, ISer.Groupe)
        For Each P As IPuceable In CabGRo
            If Not P Is ISer Then
                P.Puce = CType(PP.Puce.Clone, MyPuce)
                P.IsPoint = PP.IsPoint
            End If
        Next

    End Sub

    Private Sub GestionPOINTS(ByVal Op As MyOption)
        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Point Then
            Throw New MyErreurException("Vous devez sélectionner une série de type POINT avec l'option SELECT.", Op)
        End If
        ' The type check above makes this cast succeed; POINTS only applies a named point style.
        Dim Se As MyPoint = CType(ISer, MyPoint)

        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyPoint.NomExist(nom) Then
                Dim MM As New MyPoint(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies a named circle style, then RAYON (defaulting to the current radius), then VARR,
    ''' whose column gives the per-point radius values.
    ''' </summary>
    Private Sub GestionCERCLES(ByVal Op As MyOption)

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Cercle Then
            Throw New MyErreurException("Vous devez sélectionner une série de type CERCLE avec l'option SELECT.", Op)
        End If
        Dim Se As MyCercle = CType(ISer, MyCercle)

        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyCercle.NomExist(nom) Then
                Dim MM As New MyCercle(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        Dim RA As MyArg = Op.Args("RAYON")
        Se.Rayon = CType(RA.GetNumber(Se.Rayon), Single)

        'Ajout VAR R
        If Op.Args("VARR").IsInit Then
            ' Ta is created on declaration, so this guard only applies if it was cleared.
            If Ta Is Nothing Then
                Throw New MyErreurException("Vous devez ouvrir une table avant de définir une variable de cercles.", Op)
            End If
            Dim Vl As String
            Vl = Op.Args("VARR").GetString("")
            If Not [Ta].VariablesAttributs.VariableExiste(Vl) Then
                Throw New MyErreurException("La variable " & Vl & " de l'argument VARR n'appartient pas à la table " & [Ta].Fichier & ".", Op)
            End If
            ' The radius column is stored in the series' group slot (mGroup), read from Ta.
            Se.Series.mGroup = New MySerie([Ta], Vl, False)
        End If

    End Sub

    ''' <summary>
    ''' Applies a named bar style first, then the width and flags, then the bar type.
    ''' </summary>
    Private Sub GestionBARRES(ByVal Op As MyOption)
        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Barre Then
            Throw New MyErreurException("Vous devez sélectionner une série de type BARRE avec l'option SELECT.", Op)
        End If
        Dim Se As MyBarre = CType(ISer, MyBarre)

        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyBarre.NomExist(nom) Then
                Dim MM As New MyBarre(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        Se.Largeur = Op.Args("WIDTH").GetNumber(Se.Largeur)
        ' Each flag is set from the presence of its argument, so leaving one out turns it off
        ' rather than keeping its previous value.
        Se.IsEmpile = CBool(Op.Args("ISEMPILE").IsInit)
        Se.IsAbscisseLabel = CBool(Op.Args("ISABSCISSELABEL").IsInit)
        Se.IsValuesLabel = CBool(Op.Args("ISVALUELABEL").IsInit)
        If Op.Args("TYPE").IsInit Then
            Dim Ty As MyBarre.TypeDeBarre
            Try
                ' An unknown bar TYPE falls back to Barre3D.
                Ty = CInt([Enum].Parse(GetType(MyBarre.TypeDeBarre), Op.Args("TYPE").Texte, True))
            Catch ex As Exception
                Ty = MyBarre.TypeDeBarre.Barre3D
            End Try
            Se.TypeBarre = Ty
        End If

    End Sub

    ''' <summary>
    ''' Applies a named pie style, then centre, radius and 3D settings. Coordinates and sizes
    ''' default to their current values, while the boolean flags are reset from presence.
    ''' </summary>
    Private Sub GestionPIE(ByVal Op As MyOption)

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Pie Then
            Throw New MyErreurException("Vous devez sélectionner une série de type SLICE avec l'option SELECT.", Op)
        End If
        Dim Se As MyPie = CType(ISer, MyPie)
        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyPie.NomExist(nom) Then
                Dim MM As New MyPie(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        Dim COX As MyArg = Op.Args("X")
        Dim COY As MyArg = Op.Args("Y")
        Dim RA As MyArg = Op.Args("RAYON")
        ' The centre is read as doubles and stored in a PointF; RAYON is narrowed to Single.
        Dim X As Double = COX.GetNumber(CType(Se.Coord1.X, Double))
        Dim Y As Double = COY.GetNumber(CType(Se.Coord1.Y, Double))
        Dim R As Double = RA.GetNumber(CType(Se.Rayon, Double))
        Se.Coord1 = New PointF(X, Y)
        Se.Rayon = CType(R, Single)
        ' IS3D, ISLABELIN and ISLABELPCT are turned off when absent.
        Se.Is3D = CBool(Op.Args("IS3D").IsInit)
        Se.IsLabelIN = CBool(Op.Args("ISLABELIN").IsInit)
        Se.IsLabelPCT = CBool(Op.Args("ISLABELPCT").IsInit)
        Se.Epaisseur3D = CType(Op.Args("EPAISSEUR3D").GetInteger(CInt(Se.Epaisseur3D)), Short)
        Se.Extrusion = CType(Op.Args("EXTRUSION").GetInteger(Se.Extrusion), Short)

    End Sub

    ''' <summary>
    ''' Same settings as PIE for a slice, plus VARR, which reads a column of Ta into the series'
    ''' group slot.
    ''' </summary>
    Private Sub GestionSLICE(ByVal Op As MyOption)

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Slice Then
            Throw New MyErreurException("Vous devez sélectionner une série de type SLICE avec l'option SELECT.", Op)
        End If
        Dim Se As MySlice = CType(ISer, MySlice)
        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MySlice.NomExist(nom) Then
                Dim MM As New MySlice(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        Dim COX As MyArg = Op.Args("X")
        Dim COY As MyArg = Op.Args("Y")
        Dim RA As MyArg = Op.Args("RAYON")
        Dim X As Double = COX.GetNumber(CType(Se.Coord1.X, Double))
        Dim Y As Double = COY.GetNumber(CType(Se.Coord1.Y, Double))
        Dim R As Double = RA.GetNumber(CType(Se.Rayon, Double))
        Se.Coord1 = New PointF(X, Y)
        Se.Rayon = CType(R, Single)

        Se.Is3D = CBool(Op.Args("IS3D").IsInit)
        Se.IsLabelIN = CBool(Op.Args("ISLABELIN").IsInit)
        Se.IsLabelPCT = CBool(Op.Args("ISLABELPCT").IsInit)
        Se.Epaisseur3D = CType(Op.Args("EPAISSEUR3D").GetInteger(CInt(Se.Epaisseur3D)), Short)
        Se.Extrusion = CType(Op.Args("EXTRUSION").GetInteger(Se.Extrusion), Short)

        ' The VARR column is read from the current table Ta.
        If Op.Args("VARR").IsInit Then
            If Ta Is Nothing Then
                Throw New MyErreurException("Vous devez ouvrir une table avant de définir une variable de rayon des splines.", Op)
            End If
            Dim Vl As String
            Vl = Op.Args("VARR").GetString("")
            If Not [Ta].VariablesAttributs.VariableExiste(Vl) Then
                Throw New MyErreurException("La variable " & Vl & " de l'argument VARR n'appartient pas à la table " & [Ta].Fichier & ".", Op)
            End If
            Se.Series.mGroup = New MySerie([Ta], Vl, False)
        End If

    End Sub

    ''' <summary>
    ''' Applies a named spline style, then the curve type and tension.
    ''' </summary>
    Private Sub GestionSPLINES(ByVal Op As MyOption)

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If

        If ISer.Type <> IGraphItem.TypeItem.Spline Then
            Throw New MyErreurException("Vous devez sélectionner une série de type SPLINE avec l'option SELECT.", Op)
        End If
        Dim Se As MySpline = CType(ISer, MySpline)
        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MySpline.NomExist(nom) Then
                Dim MM As New MySpline(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If
        ' An unknown COURBE falls back to AireCourbe.
        If Op.Args("COURBE").IsInit Then
            Dim co As MySpline.TypeDeCourbeEnum
            Try
                co = CInt([Enum].Parse(GetType(MySpline.TypeDeCourbeEnum), Op.Args("COURBE").Texte, True))
            Catch ex As Exception
                co = MySpline.TypeDeCourbeEnum.AireCourbe
            End Try
            Se.TypeCourbe = co
        End If
        If Op.Args("TENSION").IsInit Then
            ' TENSION is given as a whole percentage: 50 sets 0.5. The default is the current
            ' tension times 100, so the value is unchanged when the argument cannot be read.
            Se.Tension = CType(Op.Args("TENSION").GetInteger(CInt(Se.Tension * 100)) / 100, Single)
        End If

    End Sub

    ''' <summary>
    ''' Applies a named radar style, the centre and radius, then the grid rings, which are stored as
    ''' the series' group slot (mGroup).
    ''' </summary>
    Private Sub GestionRADAR(ByVal Op As MyOption)
        Dim i As Integer

        If ISer Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If
        If ISer.Type <> IGraphItem.TypeItem.Radar Then
            Throw New MyErreurException("Vous devez sélectionner une série de type RADAR avec l'option SELECT.", Op)
        End If
        Dim Se As MyRadar = CType(ISer, MyRadar)
        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyRadar.NomExist(nom) Then
                Dim MM As New MyRadar(nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        ' X, Y and RAYON default to the current centre and radius.
        Dim GRIL As MyArg = Op.Args("GRIDVALUES")
        Dim COX As MyArg = Op.Args("X")
        Dim COY As MyArg = Op.Args("Y")
        Dim RA As MyArg = Op.Args("RAYON")
        Dim X As Double = COX.GetNumber(CType(Se.Coord1.X, Double))
        Dim Y As Double = COY.GetNumber(CType(Se.Coord1.Y, Double))
        Dim R As Double = RA.GetNumber(CType(Se.Rayon, Double))
        Se.Coord1 = New PointF(X, Y)
        Se.Rayon = CType(R, Single)

        ' GROUP
        Dim Val As String = ""

        ' An explicit GRIDVALUES list replaces the rings.
        If GRIL.IsInit Then
            Val = GRIL.GetString("")
            Se.mSeries.mGroup.Clear()
            Se.mSeries.mGroup.Nom = "Grille"
            Se.mSeries.mGroup.mT = MyVariable.TypeDeVariable.[Double]
            Se.mSeries.mGroup.AddListe(Val)
        Else
            ' Without GRIDVALUES, rings are only created when there are none yet: five, evenly
            ' spaced up to the radius. For example, R=100 gives "20,40,60,80,100".
            If Se.mSeries.mGroup.Count = 0 Then
                Val = (R / 5).ToString()
                For i = 2 To 5
                    Val = Val & "," & ((i * R / 5).ToString)
                Next
                Se.mSeries.mGroup.Clear()
                Se.mSeries.mGroup.Nom = "Grille"
                Se.mSeries.mGroup.mT = MyVariable.TypeDeVariable.[Double]
                Se.mSeries.mGroup.AddListe(Val)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the background of a radar group. The background is computed once from the group's first
    ''' radar, then a clone of it goes to each radar of the group.
    ''' </summary>
    Private Sub GestionRADARBACK(ByVal Op As MyOption)

        Dim GROUPE As MyArg = Op.Args("GROUPE")

        Dim LG As Integer
        'Récupération des sous items à enlever
        Dim ar As MyGraphItems
        Dim Ra As MyRadar
        ' GROUPE is required, but its absence is only a warning; an unknown group number is fatal.
        If GROUPE.IsInit Then
            LG = GROUPE.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Radar, LG) Then
                ' A clone is used as the source, so the background is built from the group's
                ' current background without touching any radar until the copy loop.
                Ra = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Radar, LG).Clone, MyRadar)
            Else
                Throw New MyErreurException("Les Radars N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            Throw New MyAttentionException("Vous devez choisir un groupe de radars existant avec l'argument GROUPE.", Op)
        End If

        ' Reads the background from the option, defaulting to the clone's current background.
        Ra.mBackRadar = MyBackground.GetFromOption(Op, Ra.mBackRadar, True)
        ' Each radar gets its own clone rather than a shared object.
        ar = mGR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Radar, LG)
        Dim RR As MyRadar
        For Each RR In ar
            RR.mBackRadar = CType(Ra.mBackRadar.Clone, MyBackground)
        Next
    End Sub

    ''' <summary>
    ''' Edits the graph's single frame item, which takes no group number. A named frame style is
    ''' applied first, then margins and the frame background.
    ''' </summary>
    Private Sub GestionCADRE(ByVal Op As MyOption)

        Dim Se As MyCadre = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre), MyCadre)
        If Op.Args("NOM").IsInit Then
            Dim nom As String = Op.Args("NOM").GetString("")
            If MyCadre.NomExist(mGR.Graph, nom) Then
                Dim MM As New MyCadre(mGR.Graph, nom)
                If Not MM Is Nothing Then
                    Se.GetProprietesFromOpen(MM)
                End If
            End If
        End If

        ' HasMarge follows the presence of MARGE, so leaving it out turns margins off.
        mGR.Graph.HasMarge = Op.Args("MARGE").IsInit
        Se.ArrierePlan = MyBackground.GetFromOption(Op, Se.ArrierePlan, True)
        Se.MargeGauche = Op.Args("LEFTMARGE").GetInteger(Se.MargeGauche)
        Se.MargeDroite = Op.Args("RIGHTMARGE").GetInteger(Se.MargeDroite)
        Se.MargeHaut = Op.Args("TOPMARGE").GetInteger(Se.MargeHaut)
        Se.MargeBas = Op.Args("BOTTOMMARGE").GetInteger(Se.MargeBas)

    End Sub

    Private Sub GestionARRIEREPLAN(ByVal Op As MyOption)

        Dim Se As MyCadre = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre), MyCadre)
        ' Sets mBackGround, a different field from the ArrierePlan that CADRE sets.
        Se.mBackGround = MyBackground.GetFromOption(Op, Se.mBackGround, True)

    End Sub

    ''' <summary>
    ''' Edits the text style of the current title or series. The target is chosen as in TEXTEBACK:
    ''' title text, else abscissa font with ISABSCISSE, else value font.
    ''' </summary>
    Sub GestionTEXTE(ByVal Op As MyOption)

        If ISer Is Nothing And ILab Is Nothing Then
            Throw New MyErreurException("Vous devez sélectionner une série avec l'option SELECT.", Op)
        End If
        'Test Gestion de l'Alignement pour les textes ----------------------------------
        Dim TX As MyTexte
        If ILab IsNot Nothing Then
            TX = ILab.Texte
        ElseIf Op.Args("ISABSCISSE").IsInit Then
            TX = ISer.PoliceAbscisses
        Else
            TX = ISer.PoliceValeurs
        End If

        ' GetTexteFromOption returns the text updated from the option's arguments, starting from
        ' the chosen one.
        TX = MyTexte.GetTexteFromOption(Op, TX)
        ' A series' label values take the resulting number format.
        If ISer IsNot Nothing Then
            ISer.Series.mLabel.Format = TX.mFormat
        End If

        ' Messages collected while reading the option, for example about argument values, are
        ' logged.
        If Op.IsMessages() Then
            onInfoLog(Op.GetMessages())
        End If

    End Sub

    ''' <summary>
    ''' Builds or edits a title label and makes it current for the options that follow. A new title
    ''' comes from the graph's template and is numbered after the existing title groups.
    ''' </summary>
    Sub GestionTITRE(ByVal Op As MyOption)
        Dim GROUPE As MyArg = Op.Args("GROUPE")
        Dim LG As Integer
        Dim NEWGROUP As Boolean = True
        Dim Se As MyLabelTitre

        If GROUPE.IsInit Then
            LG = GROUPE.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Titre, LG) Then
                Se = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, LG), MyLabelTitre)
                NEWGROUP = False
            Else
                Throw New MyErreurException("Les " & IGraphItem.TypeItem.Titre.ToString _
                                            & " N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            ' The template title is used for a new group; an unknown GROUPE number is fatal.
            Se = CType(MyGraph.GetItem(mGR.Graph, IGraphItem.TypeItem.Titre), MyLabelTitre)
            LG = mGR.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Titre)
        End If

        ' X and Y are read as whole numbers and default to the current position.
        Se.Coord1 = New PointF(Op.Args("X").GetInteger(CInt(Se.Coord1.X)), Op.Args("Y").GetInteger(CInt(Se.Coord1.Y)))

        Se.Texte = MyTexte.GetTexteFromOption(Op, Se.Texte)

        'INITIALISES LES VALEURS
        If NEWGROUP Then
            mGR.Graph.AddItem(Se)
        End If
        ' Switching the selection to the title means a following TEXTE or TEXTEBACK edits this
        ' title rather than a series.
        ILab = Se
        ISer = Nothing

    End Sub

    'RENVOIE LE MIN ET MAX POUR CHACUNE DES VARIABLES
    Private Sub GestionMinMax(ByVal VX As String, ByVal VarY As String)

        ' Uses the stored bounds when both axes already have a span. Otherwise it computes the
        ' bounds from Ta's minimum and maximum of the two variables, padded by a tenth of their
        ' range on each side. For example, Y from 0 to 50 becomes -5 to 55.
        If (mMinX <> mMaxX) And (mMinY <> mMaxY) Then
            MinX = mMinX
            MaxX = mMaxX
            MinY = mMinY
            MaxY = mMaxY
        Else
            'Calcul des min max alpha
            '------ BORNES ABSCISSES AUTOMATIQUES
            MaxX = CType(Ta.MaxVar(VX), Single)
            ' Both variables are read from the current table Ta.
            MinX = CType(Ta.MinVar(VX), Single)

            MaxY = CType(Ta.MaxVar(VarY), Single)
            MinY = CType(Ta.MinVar(VarY), Single)
            ' The padding is taken from each axis's own range.
            Dim Diff As Double = (MaxY - MinY)
            MaxY += Diff / 10
            MinY -= Diff / 10
            Diff = (MaxX - MinX)
            MaxX += Diff / 10
            MinX -= Diff / 10
        End If
        ' Bounds that were already set are installed again as they are.
        If (mMinX <> mMaxX) And (mMinY <> mMaxY) Then
            MinX = mMinX
            MaxX = mMaxX
            MinY = mMinY
            MaxY = mMaxY
            mGR.Graph.InitMinMax(CSng(MinX), CSng(MinY), CSng(MaxX), CSng(MaxY))
        Else
            ' A constant Y variable (MinY = MaxY) leaves the stored bounds and the graph
            ' unchanged.
            If MinY = MaxY Then
                Exit Sub
            End If
            mMinX = MinX
            mMaxX = MaxX
            mMinY = MinY
            mMaxY = MaxY
            mGR.Graph.InitMinMax(CSng(MinX), CSng(MinY), CSng(MaxX), CSng(MaxY))
        End If

    End Sub

    ''' <summary>
    ''' Handles MINMAX: only the bounds given are changed. They are installed once both axes have a
    ''' non-zero span. For example, XMIN 0 XMAX 100 alone installs nothing while Y is still 0..0,
    ''' and the first series would then recompute all four bounds.
    ''' </summary>
    Private Sub GestionMinMax(ByVal Op As MyOption)

        ' The -10 and 10 defaults are used only by GetNumber, when an argument is present.
        If Op.Args("XMIN").IsInit Then mMinX = CSng(Op.Args("XMIN").GetNumber(-10))
        If Op.Args("YMIN").IsInit Then mMinY = CSng(Op.Args("YMIN").GetNumber(-10))

        If Op.Args("XMAX").IsInit Then mMaxX = CSng(Op.Args("XMAX").GetNumber(10))
        If Op.Args("YMAX").IsInit Then mMaxY = CSng(Op.Args("YMAX").GetNumber(10))

        ' Same "set" test as GestionMinMaxSerie, which skips its own computation once this holds.
        If (mMinX <> mMaxX) And (mMinY <> mMaxY) Then
            mGR.Graph.InitMinMax(mMinX, mMinY, mMaxX, mMaxY)
        End If

    End Sub

    ''' <summary>
    ''' Clears the whole graph with ALL, or one group given by GROUPE and TYPE.
    ''' </summary>
    Private Sub GestionCLEAR(ByVal Op As MyOption)

        Dim L As Boolean = Op.Args("ALL").IsInit
        Dim C As Boolean = Op.Args("GROUPE").IsInit
        Dim Y As Boolean = Op.Args("TYPE").IsInit

        ' The selection is dropped before the arguments are checked, so it is lost even when the
        ' option turns out to be invalid.
        ISer = Nothing
        ILab = Nothing

        ' ALL takes priority over GROUPE and TYPE.
        If L Then
            mGR.Graph.Clear()
            Exit Sub
        ElseIf C And Y Then
            ' GROUPE defaults to -1 when it cannot be read as a number.
            Dim ur As Integer = Op.Args("GROUPE").GetInteger(-1)
            Dim TI As IGraphItem.TypeItem

            Try
                ' TYPE is parsed with case sensitivity, as in SELECT; an unknown name is fatal.
                TI = [Enum].Parse(GetType(IGraphItem.TypeItem), Op.Args("TYPE").Texte)
            Catch ex As Exception
                Throw New MyErreurException("Vous devez définir un type d'items valide.", Op)
            End Try

            ' Removes all items of that type and group number.
            mGR.Graph.mItems.RemoveGroupe(TI, ur)

        Else
            Throw New MyErreurException("Vous devez définir l'argument ALL ou les arguments GROUPE+TYPE.", Op)
        End If

    End Sub

    ''' <summary>
    ''' Builds or edits a vertical grid (abscissa item). Its border is read from the BORD arguments
    ''' and always made visible. VALUES gives the grid positions as a comma list, for example
    ''' "0,10,20". GROUPE alone copies the border onto every item of that group.
    ''' </summary>
    Private Sub GestionGRILLEX(ByVal Op As MyOption)

        Dim G2 As MyArg = Op.Args("GROUPE")
        Dim G3 As MyArg = Op.Args("VALUES")

        Dim LG As Integer
        Dim NEWGROUP As Boolean = True
        Dim Se As MyAbscisse

        ' An unknown group number is fatal; without GROUPE a new item is numbered after the
        ' existing abscissa groups.
        If G2.IsInit Then
            LG = G2.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Abscisse, LG) Then
                Se = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Abscisse, LG), MyAbscisse)
                NEWGROUP = False
            Else
                Throw New MyErreurException("Les abscisses N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            Se = New MyAbscisse
            LG = mGR.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Abscisse)
        End If

        'Bord d'échelle
        Se.Bord = MyBord.GetBordFromOption(Op, "BORD", Se.Bord)
        ' The border is made visible even when no BORD arguments were given.
        Se.Bord.IsBord = True

        ' The positions are emptied before VALUES is read, so a given list fully replaces them.
        Se.mSeries.mX.Clear()

        ' With VALUES, a new item is added to the graph, and the item becomes current.
        If G3.IsInit = True Then
            Dim Val As String = G3.GetString("")
            Se.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.[Double], "0", "", Val)
            If NEWGROUP Then
                mGR.Graph.AddItem(Se)
            End If
            ISer = Se
        ElseIf G2.IsInit = True Then
            ' Without VALUES, each item of the group receives its own clone of the border.
            Dim ab As MyGraphItems = mGR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Abscisse, LG)
            For Each mmm As MyAbscisse In ab
                mmm.Bord = CType(Se.Bord.Clone, MyBord)
            Next
            ISer = Se
        End If

    End Sub

    ''' <summary>
    ''' Same as GRILLEX for a horizontal grid (ordinate item) and the ordinate groups.
    ''' </summary>
    Private Sub GestionGRILLEY(ByVal Op As MyOption)

        Dim G2 As MyArg = Op.Args("GROUPE")
        Dim G3 As MyArg = Op.Args("VALUES")

        Dim LG As Integer
        Dim NEWGROUP As Boolean = True
        Dim Se As MyOrdonnee

        If G2.IsInit Then
            LG = G2.GetInteger(0)
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Ordonnee, LG) Then
                Se = CType(mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ordonnee, LG), MyOrdonnee)
                NEWGROUP = False
            Else
                Throw New MyErreurException("Les ordonnées N°" & LG.ToString & " n'existent pas.", Op)
            End If
        Else
            Se = New MyOrdonnee
            LG = mGR.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Ordonnee)
        End If

        ' The border is read from the BORD arguments and forced visible, as for the abscissa grid.
        Se.Bord = MyBord.GetBordFromOption(Op, "BORD", Se.Bord)
        Se.Bord.IsBord = True

        Se.mSeries.mX.Clear()

        ' VALUES gives the grid positions as a comma list and makes the item current.
        If G3.IsInit = True Then
            Dim Val As String = G3.GetString("")
            Se.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.[Double], "0", "", Val)
            mGR.Graph.AddItem(Se)
            If NEWGROUP Then
                mGR.Graph.AddItem(Se)
            End If
            ISer = Se
        ElseIf G2.IsInit Then
            ' Without VALUES, each ordinate of the group receives its own clone of the border.
            Dim ab As MyGraphItems = mGR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Ordonnee, LG)
            For Each mmm As MyOrdonnee In ab
                mmm.Bord = CType(Se.Bord.Clone, MyBord)
            Next
            ISer = Se
        End If

    End Sub

    ''' <summary>
    ''' Prefixes the text with "ATTENTION:" and a tab, the same form as the warning exceptions.
    ''' </summary>
    Protected Sub onInfoLogATTENTION(ByVal Info As String)

        RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)

    End Sub

    ''' <summary>
    ''' Prefixes the text with "NOTE:" and a tab, used for the export messages.
    ''' </summary>
    Protected Sub onInfoLogNOTE(ByVal Info As String)

        RaiseEvent InfoLog("NOTE:" & vbTab & Info)

    End Sub

    ''' <summary>
    ''' Raises the text unchanged; the empty strings sent by SetProcOptions give blank log lines.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)

        RaiseEvent InfoLog(Info)

    End Sub

    ''' <summary>
    ''' Raises Compile with the generated procedure text. Callers then read the procedure's output
    ''' file, so a handler must run it before returning.
    ''' </summary>
    Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        RaiseEvent Compile(Code, Silent, Forced)

    End Sub

End Class
