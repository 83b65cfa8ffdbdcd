' Runs a COUCHEMSH procedure against a map control. SetProcOptions walks the procedure's options
' in execution order, ExecuteOption routes each one by name prefix to a Gestion handler, and the
' handlers work on the control's map (mCC.mCarte) and its layer list. The handlers share the
' current layer IA, the selection captured at the start of the run, and the IsRedessine flag that
' gates the final redraw. The handlers shown here build a flow layer from a table file, linking an
' origin and a destination layer, and set page layout geometry. A MyAttentionException is logged
' and the run continues, while any other exception triggers a redraw and is rethrown as an
' InvalidCastException.
Imports Selrazo.Carte.Objets
Imports Selrazo.Config.MyProc
Imports Selrazo.Carte.Couches
Imports System.Drawing
Imports Selrazo.Carte.Base
Imports System.IO
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Data

Imports Selrazo.Config

Namespace Procedures
Partial Public Class ClasseProcCOUCHEMSH

    Implements IDisposable

    ''' <summary>
    ''' Map control passed to the constructor; its mCarte may be Nothing, so each handler checks it
    ''' before touching the map.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Procedure being run, replaced at each SetProcOptions call; its options are read by execution
    ''' order.
    ''' </summary>
    Private mP As MyProc
    ''' <summary>
    ''' The current layer that layer options act on. OUVRE and SELECT set it, and SUPPRIMER
    ''' and OPENRASTERS clear it.
    ''' </summary>
    Private IA As MyCoucheFactory

    ''' <summary>
    ''' Set only when the layer selected at the start of the run already has selected IDs;
    ''' ArrayIndexSelection then holds those IDs.
    ''' </summary>
    Private IsSelection As Boolean

    Private ArrayIndexSelection As Index.MyRowIDArray

    Private TypeParentRetained As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Aucun
    Private NomCoucheRetained As String

    Private ArrayIndexSelectionRetained As Index.MyRowIDArray
    Private IsSelectionRetained As Boolean
    ''' <summary>
    ''' Starts True; SetProcOptions redraws the map after the loop and before rethrowing an error
    ''' only while this is True.
    ''' </summary>
    Private IsRedessine As Boolean = True

    Public Event InfoLog As InfoLogEventHandler
    Public Event AffichePanel As AffichePanelEventHandler
    Public Event Compile As CompileEventHandler
    Public Event CopieFicSansDecomp As CopieFicSansDecompEventHandler

    Public Event CarteProducted As CarteProductedEventHandler

    ''' <summary>
    ''' Only stores the control; no map needs to be open yet.
    ''' </summary>
    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub
    ''' <summary>
    ''' Forwards a panel index and text to AffichePanel subscribers unchanged.
    ''' </summary>
    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    ''' <summary>
    ''' Entry point for a run: it logs a start banner, captures the current selection, executes
    ''' every option in order, redraws once and logs the elapsed time.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        mP = P
        ' Kept so the end banner can report the duration; this local shadows the Now property
        ' inside the method.
        Dim Now As DateTime = DateAndTime.Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc COUCHEMSH, " & Now.ToLongDateString & " " & Now.ToLongTimeString)
        onInfoLog("")
        ' The selection is read once, before any option runs, so options that change the selection
        ' later do not update these fields here.
        If mCC IsNot Nothing AndAlso mCC.mCarte IsNot Nothing Then
            IA = mCC.GetCoucheFactorySelected
            If IA IsNot Nothing AndAlso IA.SelectedIDs.Count > 0 Then
                Me.IsSelection = True
                Me.ArrayIndexSelection = IA.SelectedIDs
            End If
        End If
        ' Options are fetched by execution order from 1 to the count, not in declaration order.
        For I As Integer = 1 To mP.GetNbLignesMultipleExecution
            Dim MyOption As MyOption = mP.GetItemByExecutionOrder(I)
            Try
                ExecuteOption(MyOption)
            Catch ex As MyErreurException
                ' An error option stops the whole run: the map is first redrawn to show what was
                ' done so far, then only the message is passed on, wrapped in an
                ' InvalidCastException.
                If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
                    mCC.mCarte.ReDraw()
                End If
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                ' Warnings do not stop the run; the message is logged and the next option
                ' executes.
                onInfoLog(ex.Message)
            Catch ex As Exception
                If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
                    mCC.mCarte.ReDraw()
                End If
                Throw New InvalidCastException(ex.Message)
            End Try
        Next I
        ' A single redraw at the end covers all options, so handlers that use the SansRedraw calls
        ' rely on it.
        If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
            mCC.mCarte.ReDraw()
        End If
        Dim MyTime As TimeSpan = DateTime.Now.Subtract(Now)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc COUCHEMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(MyTime))
        onInfoLog("")

    End Sub

    ''' <summary>
    ''' Dispatches on StartsWith, so the first matching prefix in this chain wins and a name
    ''' matching no prefix is silently skipped. An option that is not initialised is rejected before
    ''' any dispatch.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If
        If Op.Nom.StartsWith("OUVRE") Then
            GestionOUVRE(Op)
        ElseIf Op.Nom.StartsWith("AJOUTERFLUX") Then
            GestionAJOUTERFLUX(Op)
        ElseIf Op.Nom.StartsWith("FICHES") Then
            GestionFICHES(Op)
        ElseIf Op.Nom.StartsWith("OPENRASTERS") Then
            GestionOPENSTREETMAP(Op)
        ElseIf Op.Nom.StartsWith("JOINTUREFICHIER") Then
            GestionJOINTUREFICHIER(Op)
        ElseIf Op.Nom.StartsWith("SCHEMACOULEURS") Then
            GestionSCHEMACOULEURS(Op)
        ElseIf Op.Nom.StartsWith("SCHEMAPUCES") Then
            GestionSCHEMAPUCES(Op)
        ElseIf Op.Nom.StartsWith("SCHEMAFLECHES") Then
            GestionSCHEMAFLECHES(Op)
        ElseIf Op.Nom.StartsWith("SCHEMABORDS") Then
            GestionSCHEMABORDS(Op)
        ElseIf Op.Nom.StartsWith("SUPPRIMER") Then
            GestionSUPPRIMERCOUCHE(Op)
        ElseIf Op.Nom.StartsWith("SELECT") Then
            GestionSELECT(Op)
        ElseIf Op.Nom.StartsWith("COUCHES") Then
            GestionCOUCHES(Op)
        ElseIf Op.Nom.StartsWith("SETID") Then
            GestionSETID(Op)
        ElseIf Op.Nom.StartsWith("SETOPACITE") Then
            GestionSETOPACITE(Op)
        ElseIf Op.Nom.StartsWith("SETVARANALYSE") Then
            GestionSETVARANALYSE(Op)
        ElseIf Op.Nom.StartsWith("SETVARCATEGORIE") Then
            GestionSETVARCATEGORIE(Op)
        ElseIf Op.Nom.StartsWith("SETCHALANDISE") Then
            GestionSETCHALANDISE(Op)
        ElseIf Op.Nom.StartsWith("BACKGROUND") Then
            GestionBACKGROUND(Op)
        ElseIf Op.Nom.StartsWith("BORDER") Then
            GestionBORDER(Op)
        ElseIf Op.Nom.StartsWith("SETETIQUETTES") Then
            GestionSETETIQUETTES(Op)
        ElseIf Op.Nom.StartsWith("WHERE") Then
            GestionWHERE(Op)
        ElseIf Op.Nom.StartsWith("SAUVER") Then
            GestionSAUVER(Op)
        ElseIf Op.Nom.StartsWith("ANALYSE") Then
            GestionANALYSE(Op)
        ElseIf Op.Nom.StartsWith("CREERVARIABLE") Then
            GestionCREERVARIABLE(Op)
        ElseIf Op.Nom.StartsWith("AFFECTERVALEUR") Then
            GestionAFFECTERVALEUR(Op)
        ElseIf Op.Nom.StartsWith("TITRE") Then
            GestionTITRE(Op)
        ElseIf Op.Nom.StartsWith("EFFACERANALYSE") Then
            GestionEFFACERANALYSE(Op)
        ElseIf Op.Nom.StartsWith("SETDISQUES") Then
            GestionSETDISQUES(Op)
        ElseIf Op.Nom.StartsWith("SETBATONS") Then
            GestionSETBATONS(Op)
        ElseIf Op.Nom.StartsWith("SETSECTEURSAFFRONTES") Then
            GestionSETSECTEURSAFFRONTES(Op)
        ElseIf Op.Nom.StartsWith("SETSECTEURS") Then
            GestionSETSECTEURS(Op)
        ElseIf Op.Nom.StartsWith("LEGENDEDIAGRAMMES") Then
            GestionLEGENDEDIAGRAMMES(Op)
        ElseIf Op.Nom.StartsWith("LEGENDE") Then
            GestionLEGENDE(Op)
        ElseIf Op.Nom.StartsWith("IMAGE") Then
            GestionIMAGE(Op)
        ElseIf Op.Nom.StartsWith("NOREDRAW") Then
            GestionNOREDRAW(Op)
        ElseIf Op.Nom.StartsWith("POINTS") Then
            GestionPOINTS(Op)
        ElseIf Op.Nom.StartsWith("ZOOM") Then
            GestionZOOM(Op)
        ElseIf Op.Nom.StartsWith("LABELCOUCHE") Then
            GestionLABELCOUCHE(Op)
        ElseIf Op.Nom.StartsWith("SETPLAGEZOOM") Then
            GestionSETPLAGEZOOM(Op)
        ElseIf Op.Nom.StartsWith("SETSYMBOLES") Then
            GestionSETSYMBOLES(Op)
        ElseIf Op.Nom.StartsWith("SETRAYONCERCLES") Then
            GestionSETRAYONCERCLES(Op)
        ElseIf Op.Nom.StartsWith("ARRIEREPLAN") Then
            GestionARRIEREPLAN(Op)
        ElseIf Op.Nom.StartsWith("CALQUECOUCHE") Then
            GestionCALQUECOUCHE(Op)
        ElseIf Op.Nom.StartsWith("RASTER") Then
            GestionRASTER(Op)
        ElseIf Op.Nom.StartsWith("LISTECOUCHES") Then
            GestionLISTECOUCHES(Op)
        ElseIf Op.Nom.StartsWith("REDRAW") Then
            GestionREDRAW(Op)
        ElseIf Op.Nom.StartsWith("GRAPHIQUE") Then
            GestionGRAPHIQUE(Op)
        ElseIf Op.Nom.StartsWith("SETPROJECTION") Then
            GestionSETPROJECTION(Op)
        ElseIf Op.Nom.StartsWith("MISEENPAGE") Then
            GestionMISEENPAGE(Op)
        ElseIf Op.Nom.StartsWith("ENCART") Then
            GestionENCART(Op)
        ElseIf Op.Nom.StartsWith("EXPORTXY") Then
            GestionEXPORTXY(Op)
        ElseIf Op.Nom.StartsWith("REDUCTION") Then
            GestionREDUCTION(Op)
        ElseIf Op.Nom.StartsWith("IMPRESSION") Then
            GestionIMPRESSION(Op)
        End If
    End Sub

#Region "Ajouter Flux"
    ''' <summary>
    ''' Validates the AJOUTERFLUX arguments against the flow file's own variables and resolves the
    ''' origin and destination layers before anything is added, so a bad argument leaves the layer
    ''' list unchanged.
    ''' </summary>
    Private Sub GestionAJOUTERFLUX(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de flux.", Op)
        End If
        Dim Fichier As String
        Dim MyTable As New MyTable
        If Op.Args("FICHIER").IsInit Then
            ' The file name is resolved through RenvoiFichier before the existence test, and the
            ' error message quotes the name as the user typed it.
            Fichier = Selrazo.Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), "selrazo", False)
            If Not File.Exists(Fichier) Then Throw New MyErreurException("Le fichier de flux " & Op.Args("FICHIER").GetString("") & " n'existe pas", Op)
            MyTable.Fichier = Fichier
        Else
            Throw New MyErreurException("L'option AJOUTERFLUX doit avoir l'argument FICHIER renseigné avec un fichier existant.", Op)
        End If
        ' VARIDORI and VARIDDEST are both required; VARID and VARVALEUR are optional.
        If Not (Op.Args("VARIDORI").IsInit And Op.Args("VARIDDEST").IsInit) Then
            Throw New MyErreurException("L'option AJOUTERFLUX doit avoir les arguments VARIDORI et VARIDDEST renseignés" & vbCrLf & _
                                        "ERREUR:" & vbTab & "avec des noms de variables de la table " & Op.Args("FICHIER").GetString("") & ".", Op)
        End If
        Dim ID As String
        Dim IDOri As String
        Dim IDDest As String
        Dim Valeur As String
        Dim Variables As Selrazo.Parseur.MyVariables = MyTable.VariablesAttributs
        ' VARID is checked only when given; when absent, ID keeps GetString's fallback, and
        ' AjouterFlux then creates a new ID variable if that lookup finds no column.
        If Op.Args("VARID").IsInit AndAlso Not Variables.VariableExiste(Op.Args("VARID").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARID").GetString("") & " de l'argument VARID n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        End If
        ID = Op.Args("VARID").GetString("")
        If Not Variables.VariableExiste(Op.Args("VARIDORI").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARIDORI").GetString("") & " de l'argument VARIDORI n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        End If
        IDOri = Op.Args("VARIDORI").GetString("")
        If Not Variables.VariableExiste(Op.Args("VARIDDEST").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARIDDEST").GetString("") & " de l'argument VARIDDEST n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        End If
        IDDest = Op.Args("VARIDDEST").GetString("")
        ' An empty Valeur is what tells AjouterFlux that there is no value column.
        If Op.Args("VARVALEUR").IsInit Then
            If Not Variables.VariableExiste(Op.Args("VARVALEUR").GetString("")) Then
                Throw New MyErreurException("La variable " & Op.Args("VARVALEUR").GetString("") & " de l'argument VARVALEUR n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
            End If
            Valeur = Op.Args("VARVALEUR").GetString("")
        Else
            Valeur = ""
        End If
        Dim CoucheOri As String
        Dim CoucheDest As String
        ' Both layers default to CARTE, which means the base map itself and is compared
        ' case-insensitively; any other name must be an exact key of mListeCouches.
        CoucheOri = Op.Args("COUCHEORIGINE").GetString("CARTE")
        CoucheDest = Op.Args("COUCHEDESTINATION").GetString("CARTE")
        Dim IAOri As MyCoucheFactory
        Dim IADest As MyCoucheFactory
        ' Using the base map as an endpoint requires it to hold at least one object.
        If CoucheOri.ToUpper = "CARTE" Then
            If mCC.mCarte.Count = 0 Then
                Throw New MyErreurException("La carte n'a pas d'objets", Op)
            End If
            IAOri = CType(mCC.mCarte, MyCoucheFactory)
        Else
            If mCC.mCarte.mListeCouches.ContainsKey(CoucheOri) Then
                IAOri = mCC.mCarte.mListeCouches.Item(CoucheOri)
            Else
                Throw New MyErreurException("La couche " & CoucheOri & " n'est pas ouverte", Op)
            End If
        End If
        If CoucheDest.ToUpper = "CARTE" Then
            If mCC.mCarte.Count = 0 Then
                Throw New MyErreurException("La carte n'a pas d'objets", Op)
            End If
            IADest = CType(mCC.mCarte, MyCoucheFactory)
        Else
            If mCC.mCarte.mListeCouches.ContainsKey(CoucheDest) Then
                IADest = mCC.mCarte.mListeCouches.Item(CoucheDest)
            Else
                Throw New MyErreurException("La couche " & CoucheDest & " n'est pas ouverte", Op)
            End If
        End If
        ' Both factories are passed so that the flow layer can record their parent type and layer
        ' name.
        AjouterFlux(Fichier, ID, IDOri, IDDest, Valeur, IAOri, IADest)
    End Sub

    ''' <summary>
    ''' Creates a MyFlux layer named after the file, fills it with one flow per table row keyed by
    ''' the ID column, then attaches its own table, variables and column indexes for the origin,
    ''' destination and optional value.
    ''' </summary>
    Private Sub AjouterFlux(ByVal Fichier As String, ByVal ID As String, ByVal IDOri As String, ByVal IDDest As String, ByVal Valeur As String, ByVal IAOri As MyCoucheFactory, ByVal IADest As MyCoucheFactory)
        Dim FI As New FileInfo(Fichier)
        ' The name is cut at the last dot, so for example "flux.a.txt" gives "flux.a".
        Dim NameSansExt As String = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Dim NomCouche As String = NameSansExt
        Dim IndexCouche As Integer = 0
        ' A unique name is found by appending a counter starting at 0. For example, with "flux"
        ' and "flux0" taken, the loop tries "flux0", then "flux1", which it keeps.
        Do While mCC.mCarte.mListeCouches.CleExiste(NomCouche)
            NomCouche = NameSansExt & IndexCouche.ToString
            IndexCouche += 1
        Loop
        Dim IAFlux As New MyFlux
        ' The layer is registered before it is filled, so it is already in mListeCouches while the
        ' rows are read.
        mCC.mCarte.mListeCouches.Add(NomCouche, IAFlux)
        Dim Tableau As String()
        Dim IndexColID As Integer
        Dim IndexColIDOri As Integer
        Dim IndexColIDDest As Integer
        Dim IndexColValeur As Integer
        ' A second table on the same file, used only for reading here and closed at the end; the
        ' layer gets its own table below.
        Dim MyTable As New MyTable
        MyTable.Fichier = Fichier
        Dim Variables As Selrazo.Parseur.MyVariables = MyTable.VariablesAttributs
        IndexColID = Variables.IndiceVariable(ID)
        ' A missing ID column is created in the file itself under a free name derived from "ID",
        ' with the handle set on the control only for the duration of CreateIDVar.
        If IndexColID = -1 Then
            Dim NomLibrairie As String
            Dim NewID As String = MyTable.VariablesAttributs.GetFreeName("ID")
            NomLibrairie = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(MyTable.Fichier)
            Base.MyFichier.SetHandle(mCC)
            Base.MyFichier.CreateIDVar(NomLibrairie, NomLibrairie, NewID)
            Base.MyFichier.RemoveHandle(mCC)
            ' Fichier is set again and VariablesAttributs reread before looking up NewID, the
            ' column just added to the file.
            MyTable.Fichier = MyTable.Fichier
            Variables = MyTable.VariablesAttributs
            IndexColID = Variables.IndiceVariable(NewID)
        End If

        IndexColIDOri = Variables.IndiceVariable(IDOri)
        IndexColIDDest = Variables.IndiceVariable(IDDest)
        IndexColValeur = -1
        If Valeur <> "" Then
            IndexColValeur = Variables.IndiceVariable(Valeur)
        End If
        ' Rows are numbered from 1; each flow keeps its row number so its attributes can be found
        ' again in the file, and starts undrawn.
        For I As Integer = 1 To MyTable.N
            Tableau = MyTable.RecupLigneTexte(I)
            ID = Tableau(IndexColID)
            Dim Flux As New MyFlu
            Flux.Identifiant = ID
            Flux.IndexPostionDansFichier = I
            Flux.IsDessine = False
            IAFlux.AddIfNotExist(Flux)
        Next
        IAFlux.SetParentCarte(mCC.mCarte)
        ' The layer gets a separate MyTable on the resolved file, and its variable set is built
        ' from that table's attributes.
        IAFlux.TableSELRAZO = New MyTable
        IAFlux.TableSELRAZO.Fichier = MyTable.Fichier
        IAFlux.Variables = New Selrazo.Carte.Base.Variables.MyVariables
        IAFlux.Variables.AddImport(IAFlux.TableSELRAZO.VariablesAttributs)
        IAFlux.SetIDIndex(IndexColID)
        ' The origin and destination are stored as column indexes plus the parent type and layer
        ' name of the chosen factories, not as references to the factories.
        IAFlux.SetIDOriIndex(IndexColIDOri, IAOri.TypeParent, IAOri.NomCouche)
        IAFlux.SetIDDestIndex(IndexColIDDest, IADest.TypeParent, IADest.NomCouche)
        ' The value column is set only when it was found; an index of -1 leaves the layer without
        ' one.
        If IndexColValeur > -1 Then
            IAFlux.SetValeurIndex(IndexColValeur)
        End If
        MyTable.CloseTable()
    End Sub

#End Region

#Region "Mise en page"

    ''' <summary>
    ''' Applies one of three layout modes by priority: RAPPORTOBJETS rescales the objects only,
    ''' RAPPORT scales the whole control, and otherwise the drawing frame and image size are set
    ''' explicitly.
    ''' </summary>
    Private Sub GestionMISEENPAGE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas positionner les éléments.", Op)
        End If
        ' Always True here, since ExecuteOption rejects options that are not initialised.
        If Op.IsInit Then
            Dim Rapport As Double
            Dim CarteLeft As Integer
            Dim CarteTop As Integer
            Dim CarteWidth As Integer
            Dim CarteHeight As Integer
            Dim ImageWidth As Integer
            Dim ImageHeight As Integer
            If Op.Args("RAPPORTOBJETS").IsInit Then
                Rapport = Op.Args("RAPPORTOBJETS").GetNumber("1")
                mCC.mCarte.ChangeRapportObjects(Rapport)
            Else
                If Op.Args("RAPPORT").IsInit Then
                    Rapport = Op.Args("RAPPORT").GetNumber("1")
                    ' The control size is multiplied by the ratio and rounded with CInt. For
                    ' example, 800x600 with RAPPORT 1.5 becomes 1200x900, and that size is copied
                    ' into the map before rescaling.
                    mCC.SizeControl = New Size(CInt(mCC.SizeControl.Width * Rapport), CInt(mCC.SizeControl.Height * Rapport))
                    mCC.mCarte.GetWidth = mCC.SizeControl.Width
                    mCC.mCarte.GetHeight = mCC.SizeControl.Height
                    mCC.mCarte.ChangeRapportSansRedraw(Rapport, True, True)
                Else
                    ' Each geometry argument defaults to the map's current value, so only the
                    ' values given change; for example, giving only CARTEWIDTH keeps the left,
                    ' top, height and image size.
                    CarteLeft = Op.Args("CARTELEFT").GetInteger(mCC.mCarte.mCadreDessin.X)
                    CarteTop = Op.Args("CARTETOP").GetInteger(mCC.mCarte.mCadreDessin.Y)
                    CarteWidth = Op.Args("CARTEWIDTH").GetInteger(mCC.mCarte.mCadreDessin.Width)
                    CarteHeight = Op.Args("CARTEHEIGHT").GetInteger(mCC.mCarte.mCadreDessin.Height)
                    ImageWidth = Op.Args("IMAGEWIDTH").GetInteger(mCC.mCarte.mWidth)
                    ImageHeight = Op.Args("IMAGEHEIGHT").GetInteger(mCC.mCarte.mHeight)
                    ' Fitting to the window needs a parent form; it ignores the geometry arguments
                    ' read above and returns early, so the option's messages are not logged.
                    If Op.Args("AJUSTERFENETRE").IsInit AndAlso mCC.ParentForm IsNot Nothing Then
                        mCC.AjusterPage(mCC.ParentForm.ClientSize, False)
                        Return
                    Else
                        ' The frame is set before the image size, and the optional ratio fit comes
                        ' last so that it works on the new geometry; none of these redraw.
                        mCC.mCarte.SetCadreDessin(New Rectangle(CarteLeft, CarteTop, CarteWidth, CarteHeight))
                        mCC.mCarte.SetTailleCadreSansRedraw(ImageWidth, ImageHeight)
                        If Op.Args("AJUSTERCARTE").IsInit Then
                            mCC.mCarte.AjusterRapportSansRedraw()
                        End If
                    End If
                End If
            End If
            ' Reached by every mode except the early return for AJUSTERFENETRE.
            If Op.IsMessages Then
                onInfoLog(Op.GetMessages)
            End If
        End If

    End Sub
#End Region

End Class
End Namespace
