' Runs the CARTE procedure. SetProcOptions walks the options of a MyProc in execution order, and
' ExecuteOption sends each one, by the prefix of its name, to a Gestion handler. That handler
' edits the map held by the shared CartesControl mCC: its mCarte, its layer list mListeCouches,
' labels, titles, legends and export. Handlers report problems through two private exception
' types. MyErreurException stops the procedure; MyAttentionException is logged and the next option
' runs. Most handlers need a map opened first by FONDDECARTE or OUVRECARTE, many pick their target
' layer through GetCoucheFactory, and the map is redrawn once after the loop unless NOREDRAW was
' met.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Formes.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Parseur.GeoProjections

Namespace Procedures
    Partial Public Class ClasseProcCARTE
        Implements IDisposable

        ''' <summary>
        ''' Exception that stops the procedure. SetProcOptions catches it, redraws the map if
        ''' allowed and rethrows its message as an InvalidCastException, so no later option runs.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
            End Sub

            Public Sub New(message As String)
                MyBase.New(message)
            End Sub


            Public Sub New(message As String, Op As MyOption)
                ' Builds a two-line message naming the option. For an option named TITRE and the
                ' message "x", it reads "ERREUR:<tab>Option TITRE. Le traitement va être
                ' interrompu." followed by "ERREUR:<tab>x".
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(message As String, inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Exception for a recoverable problem. SetProcOptions only logs its message and moves on
        ''' to the next option, so the map keeps every change made before it was thrown.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
            End Sub

            Public Sub New(message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(message As String, Op As MyOption)
                ' Same two-line layout as the MyErreurException one, but prefixed "ATTENTION:" and
                ' stating that processing continues.
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(message As String, inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Control that owns the map being built. Every handler reaches the map through mCC.mCarte,
        ''' which is Nothing until FONDDECARTE or OUVRECARTE has opened one.
        ''' </summary>
        Private mCC As CartesControl
        ''' <summary>
        ''' Procedure whose options are run. It is set by SetProcOptions and is Nothing before that
        ''' call.
        ''' </summary>
        Private mP As MyProc
        ''' <summary>
        ''' Starts True. A NOREDRAW option sets it to False, which stops SetProcOptions from calling
        ''' ReDraw, both after the loop and on the error paths.
        ''' </summary>
        Private IsRedessine As Boolean = True

        ''' <summary>
        ''' Receives every log line. The onInfoLog helpers at the end of the class raise it, adding
        ''' the ATTENTION or NOTE prefix and a tab where needed.
        ''' </summary>
        Event InfoLog(Info As String)
        Event AffichePanel(Index As Int16, Info As String)
        Event Compile(Code As String, Silent As Boolean, Forced As Boolean)
        Event CopieFicSansDecomp(TabIn As String, TabOut As String, KeepVars As String)

        Event CarteProducted(GR As CartesControl)


        ''' <summary>
        ''' Only stores the control; the procedure to run is supplied later through SetProcOptions.
        ''' </summary>
        Public Sub New(Gr As CartesControl)
            mCC = Gr
        End Sub

        ''' <summary>
        ''' Forwards a panel index and text to listeners of AffichePanel without touching the map.
        ''' </summary>
        Public Sub AffichePanels(Index As Int16, Info As String)
            RaiseEvent AffichePanel(Index, Info)
        End Sub

        ''' <summary>
        ''' Entry point. It stores the procedure and logs a start banner, then runs each option in
        ''' turn and redraws once at the end. It logs the elapsed time measured from the same
        ''' timestamp d used in the banner.
        ''' </summary>
        Public Sub SetProcOptions(P As MyProc)
            mP = P
            Dim d As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc CARTE, " & d.ToLongDateString() & " " & d.ToLongTimeString())
            onInfoLog("")

            Dim i As Integer
            Dim Op As MyOption
            ' Options are numbered from 1 in execution order, so the loop runs from 1 to
            ' GetNbLignesMultipleExecution inclusive. With zero options the loop is skipped and
            ' only the banners and the final redraw happen.
            For i = 1 To mP.GetNbLignesMultipleExecution
                Op = mP.GetItemByExecutionOrder(i)
                Try
                    ExecuteOption(Op)
                Catch ex As MyErreurException
                    If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then mCC.mCarte.ReDraw()
                    Throw New InvalidCastException(ex.Message)
                Catch ex As MyAttentionException
                    ' A warning is written to the log and the loop goes on with the next option.
                    onInfoLog(ex.Message)
                Catch ex As Exception
                    ' Any other failure from a handler, such as a null reference on a missing
                    ' layer, is treated like a blocking error: redraw if allowed, then rethrow as
                    ' InvalidCastException.
                    If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then mCC.mCarte.ReDraw()
                    Throw New InvalidCastException(ex.Message)
                End Try
            Next
            ' Handlers such as ANALYSE, POSITIONCARTE and TAILLECADRE call methods that do not
            ' redraw, so this single ReDraw shows all their effects together. It is skipped when
            ' no map is open or after NOREDRAW.
            If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
                mCC.mCarte.ReDraw()
            End If
            ' Measured from the same d as the start banner, so the logged duration covers every
            ' option and the final redraw.
            Dim t As TimeSpan = Date.Now.Subtract(d)

            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc CARTE, le traitement a pris : " & Fonctions.FormatIntervalTemps(t))
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Dispatches one option by the start of its upper-case name. An option that is not
        ''' properly initialised is rejected before dispatch with a plain message, without the
        ''' option-name header.
        ''' </summary>
        Private Sub ExecuteOption(Op As MyOption)
            If Op.IsInit = False Then
                Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
            End If
            ' Each test is StartsWith, so a name only needs to begin with the keyword. The first
            ' matching branch wins, which makes the order of the tests significant.
            If Op.Nom.StartsWith("FONDDECARTE") Then
                GestionFONDDECARTE(Op)
            ElseIf Op.Nom.StartsWith("OUVRECARTE") Then
                GestionOUVRECARTE(Op)
            ElseIf Op.Nom.StartsWith("AJOUTERCOUCHE") Then
                GestionAJOUTERCOUCHEMSH(Op)
            ElseIf Op.Nom.StartsWith("AJOUTERFLUX") Then
                GestionAJOUTERFLUX(Op)
            ElseIf Op.Nom.StartsWith("SETID") Then
                GestionSETID(Op)
            ElseIf Op.Nom.StartsWith("JOINTUREFICHIER") Then
                GestionJOINTUREFICHIER(Op)
            ElseIf Op.Nom.StartsWith("SETETIQUETTES") Then
                GestionSETETIQUETTES(Op)
            ElseIf Op.Nom.StartsWith("SCHEMACOULEURS") Then
                GestionSCHEMACOULEURS(Op)
            ElseIf Op.Nom.StartsWith("SETVARANALYSE") Then
                GestionSETVARANALYSE(Op)
            ElseIf Op.Nom.StartsWith("ANALYSE") Then
                GestionANALYSE(Op)
            ElseIf Op.Nom.StartsWith("SAUVER") Then
                GestionSAUVER(Op)
            ElseIf Op.Nom.StartsWith("POSITIONCARTE") Then
                GestionPOSITIONCARTE(Op)
            ElseIf Op.Nom.StartsWith("TAILLECADRE") Then
                GestionTAILLECADRE(Op)
            ElseIf Op.Nom.StartsWith("LEGENDEDIAGRAMMES") Then
                GestionLEGENDEDIAGRAMMES(Op)
            ElseIf Op.Nom.StartsWith("LEGENDE") Then
                GestionLEGENDE(Op)
            ElseIf Op.Nom.StartsWith("TITRE") Then
                GestionTITRE(Op)
            ElseIf Op.Nom.StartsWith("SUPPRIMERCOUCHE") Then
                GestionSUPPRIMERCOUCHE(Op)
            ElseIf Op.Nom.StartsWith("DIAGRAMMES") Then
                GestionDIAGRAMMES(Op)
            ElseIf Op.Nom.StartsWith("POINTS") Then
                GestionPOINTS(Op)
            ElseIf Op.Nom.StartsWith("ZONES") Then
                GestionZONES(Op)
            ElseIf Op.Nom.StartsWith("POLYGONES") Then
                GestionPOLYGONES(Op)
            ElseIf Op.Nom.StartsWith("RESEAUX") Then
                GestionRESEAUX(Op)
            ElseIf Op.Nom.StartsWith("FLUX") Then
                GestionFLUX(Op)
            ElseIf Op.Nom.StartsWith("AJOUTERRASTERS") Then
                GestionAJOUTERRASTERS(Op)
            ElseIf Op.Nom.StartsWith("ARRIEREPLAN") Then
                GestionARRIEREPLAN(Op)
            ElseIf Op.Nom.StartsWith("AJOUTERIMAGE") Then
                GestionAJOUTERIMAGE(Op)
            ElseIf Op.Nom.StartsWith("SUPPRIMERIMAGE") Then
                GestionSUPPRIMERIMAGE(Op)
            ElseIf Op.Nom.StartsWith("RAPPORTSTAT") Then
                GestionRAPPORTSTAT(Op)
            ElseIf Op.Nom.StartsWith("ACTIVERCOUCHE") Then
                GestionACTIVERCOUCHE(Op)
            ElseIf Op.Nom.StartsWith("SETPROJECTION") Then
                GestionSETPROJECTION(Op)
            ElseIf Op.Nom.StartsWith("NOREDRAW") Then
                GestionNOREDRAW(Op)
            End If
        End Sub

        ''' <summary>
        ''' Opens a base map from a .msh file. RenvoiFichier resolves the FICHIER argument with the
        ''' "msh" extension, and a missing file stops the procedure. Without a FICHIER argument
        ''' nothing happens.
        ''' </summary>
        Private Sub GestionFONDDECARTE(Op As MyOption)
            Dim arg As MyArg = Op.Args("FICHIER")
            If arg.IsInit Then
                Dim NomFichier As String = Config.Fonctions.RenvoiFichier(arg.GetString(), "msh", False)
                If File.Exists(NomFichier) = False Then
                    Throw New MyErreurException("Le fond de carte " & arg.GetString() & " n'existe pas.", Op)
                End If
                ' The empty string and False are passed as they stand to OuvreMSH; on success
                ' mCC.mCarte becomes the map the later options work on.
                mCC.OuvreMSH(NomFichier, "", False)
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as FONDDECARTE, but the FICHIER argument is resolved with the "mic"
        ''' extension and opened through OuvreMIC.
        ''' </summary>
        Private Sub GestionOUVRECARTE(Op As MyOption)
            Dim arg As MyArg = Op.Args("FICHIER")
            If arg.IsInit Then
                Dim NomFichier As String = Config.Fonctions.RenvoiFichier(arg.GetString(), "mic", False)
                If File.Exists(NomFichier) = False Then
                    Throw New MyErreurException("Le fond de carte " & arg.GetString() & " n'existe pas.", Op)
                End If
                mCC.OuvreMIC(NomFichier, False, False)
            End If
        End Sub

        ''' <summary>
        ''' Only clears IsRedessine. Later options still run, and SAUVER still calls ReDraw itself
        ''' before exporting.
        ''' </summary>
        Private Sub GestionNOREDRAW(Op As MyOption)
            If Op.IsInit Then
                IsRedessine = False
            End If
        End Sub

        ''' <summary>
        ''' Adds a layer from a .msh file to the open map. It needs an open map and an existing
        ''' file, and does nothing when FICHIER is absent.
        ''' </summary>
        Private Sub GestionAJOUTERCOUCHEMSH(Op As MyOption)
            'pour ajouter des couches à partir de fichiers msh
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de rasters.", Op)
            End If
            Dim arg As MyArg = Op.Args("FICHIER")
            If arg.IsInit Then
                Dim NomFichier As String = Config.Fonctions.RenvoiFichier(arg.GetString(), "msh", False)
                If File.Exists(NomFichier) = False Then
                    Throw New MyErreurException("La couche " & arg.GetString() & " n'existe pas", Op)
                End If

                mCC.AjouteMSH(NomFichier, "", False)
            End If
        End Sub

        Private Sub GestionAJOUTERRASTERS(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas modifier l'arrière plan.", Op)
            End If
        End Sub

        ''' <summary>
        ''' Edits the map's background frame: the inside, the frame fill (CADRE) and the border
        ''' (BORD). Each value is read back from the frame and passed to the option parser as the
        ''' starting point.
        ''' </summary>
        Private Sub GestionARRIEREPLAN(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de couche.", Op)
            End If
            Dim arg As MyCadreBackground = mCC.mCarte.mBackGround

            If Op.IsInit Then
                'gestion du background
                arg.Back = MyInterieur.GetBackFromOption(Op, arg.Back)
                arg.BackCadre = MyInterieur.GetBackFromOption(Op, "CADRE", arg.BackCadre)
                'gestion du bord
                arg.Bord = MyBord.GetBordFromOption(Op, "BORD", arg.Bord)
                ' Messages gathered by the option parsers, if any, are copied to the log.
                If Op.IsMessages Then
                    onInfoLog(Op.GetMessages())
                End If
            End If
        End Sub

        Private Sub GestionAJOUTERIMAGE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter d'image.", Op)
            End If
        End Sub

        Private Sub GestionSUPPRIMERIMAGE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer d'image.", Op)
            End If
        End Sub

        ''' <summary>
        ''' Validates the arguments of AJOUTERFLUX before AjouterFlux builds the layer. It checks
        ''' the .selrazo file, the three required variable names and the optional value variable. It
        ''' also resolves the origin and destination parents, each of which may be the map or a
        ''' named layer.
        ''' </summary>
        Private Sub GestionAJOUTERFLUX(Op As MyOption)
            Dim Fichier As String
            Dim ID, IDOri, IDDest, Valeur As String
            Dim GRDest, GROri As String
            Dim ParentDest, ParentOri As String

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de flux.", Op)
            End If

            Dim TM As New MyTable
            ' FICHIER is mandatory here, unlike in the other file options: a missing argument and
            ' a missing file both stop the procedure.
            If Op.Args("FICHIER").IsInit Then
                Fichier = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(), "selrazo", False)
                If File.Exists(Fichier) = False Then
                    Throw New MyErreurException("Le fichier de flux " & Op.Args("FICHIER").GetString() & " n'existe pas", Op)
                Else
                    TM.Fichier = Fichier
                End If
            Else
                Throw New MyErreurException("L'option AJOUTERFLUX doit avoir l'argument FICHIER renseigné avec un fichier existant.", Op)
            End If

            ' VARID, VARIDORI and VARIDDEST must all be given, and each must name a variable of
            ' the table's attributes. Any absent or unknown name is a blocking error.
            If Op.Args("VARID").IsInit And Op.Args("VARIDORI").IsInit And Op.Args("VARIDDEST").IsInit Then
                Dim Vs As Parseur.MyVariables = TM.VariablesAttributs

                If Vs.VariableExiste(Op.Args("VARID").GetString) = False Then
                    Throw New MyErreurException("La variable " & Op.Args("VARID").GetString() & " de l'argument VARID n'est pas dans la table " & Op.Args("FICHIER").GetString(), Op)
                Else
                    ID = Op.Args("VARID").GetString()
                End If

                If Vs.VariableExiste(Op.Args("VARIDORI").GetString) = False Then
                    Throw New MyErreurException("La variable " & Op.Args("VARIDORI").GetString() & " de l'argument VARIDORI n'est pas dans la table " & Op.Args("FICHIER").GetString(), Op)
                Else
                    IDOri = Op.Args("VARIDORI").GetString()
                End If
                If Vs.VariableExiste(Op.Args("VARIDDEST").GetString) = False Then
                    Throw New MyErreurException("La variable " & Op.Args("VARIDDEST").GetString() & " de l'argument VARIDDEST n'est pas dans la table " & Op.Args("FICHIER").GetString(), Op)
                Else
                    IDDest = Op.Args("VARIDDEST").GetString()
                End If
                ' VARVALEUR is optional. An empty string is passed on to mean "no value variable",
                ' and AjouterFlux then skips SetValeurIndex.
                If Op.Args("VARVALEUR").IsInit Then
                    If Vs.VariableExiste(Op.Args("VARVALEUR").GetString) = False Then
                        Throw New MyErreurException("La variable " & Op.Args("VARVALEUR").GetString() & " de l'argument VARVALEUR n'est pas dans la table " & Op.Args("FICHIER").GetString(), Op)
                    Else
                        Valeur = Op.Args("VARVALEUR").GetString()
                    End If
                Else
                    Valeur = ""
                End If
            Else
                Throw New MyErreurException("L'option AJOUTERFLUX doit avoir les arguments VARID VARIDORI et VARIDDEST renseignés" & vbCrLf & _
                                            "ERREUR:" & vbTab & "avec des noms de variables de la table " & Op.Args("FICHIER").GetString() & ".", Op)
            End If

            ' The origin parent is chosen by the first argument present, in the order ORI_CARTE,
            ' ORI_POLYGONES, ORI_RESEAUX, ORI_POINTS. With none of them, the map is the origin
            ' with an empty layer name. A named layer absent from mListeCouches stops the
            ' procedure.
            If Op.Args("ORI_CARTE").IsInit Then
                GROri = ""
                ' The parent type travels as its enum name and is parsed back with Enum.Parse,
                ' ignoring case, in AjouterFlux.
                ParentOri = Fonctions.TypeDeParent.Carte.ToString()
            ElseIf Op.Args("ORI_POLYGONES").IsInit Then
                Dim PD As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("ORI_POLYGONES").GetString())
                If PD IsNot Nothing Then
                    GROri = Op.Args("ORI_POLYGONES").GetString()
                    ParentOri = Fonctions.TypeDeParent.Polygone.ToString()
                Else
                    Throw New MyErreurException("La couche de polygônes " & Op.Args("ORI_POLYGONES").GetString() & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("ORI_RESEAUX").IsInit Then
                Dim PR As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("ORI_RESEAUX").GetString())
                If PR IsNot Nothing Then
                    GROri = Op.Args("ORI_RESEAUX").GetString()
                    ParentOri = Fonctions.TypeDeParent.Reseau.ToString()
                Else
                    Throw New MyErreurException("La couche de réseaux " & Op.Args("ORI_RESEAUX").GetString() & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("ORI_POINTS").IsInit Then
                Dim PP As MyVilles = mCC.mCarte.mListeCouches(Op.Args("ORI_POINTS").GetString())
                If PP IsNot Nothing Then
                    GROri = Op.Args("ORI_POINTS").GetString()
                    ParentOri = Fonctions.TypeDeParent.Point.ToString()
                Else
                    Throw New MyErreurException("La couche de points " & Op.Args("ORI_POINTS").GetString() & " n'existe pas.", Op)
                End If
            Else
                GROri = ""
                ParentOri = Fonctions.TypeDeParent.Carte.ToString()
            End If

            ' The destination follows the same rules as the origin, with the DEST_ prefixed
            ' arguments in the same order of priority.
            If Op.Args("DEST_CARTE").IsInit Then
                GRDest = ""
                ParentDest = Fonctions.TypeDeParent.Carte.ToString()
            ElseIf Op.Args("DEST_POLYGONES").IsInit Then
                Dim PD As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("DEST_POLYGONES").GetString())
                If PD IsNot Nothing Then
                    GRDest = Op.Args("DEST_POLYGONES").GetString()
                    ParentDest = Fonctions.TypeDeParent.Polygone.ToString()
                Else
                    Throw New MyErreurException("La couche de polygônes " & Op.Args("DEST_POLYGONES").GetString() & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("DEST_RESEAUX").IsInit Then
                Dim PR As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("DEST_RESEAUX").GetString())
                If PR IsNot Nothing Then
                    GRDest = Op.Args("DEST_RESEAUX").GetString()
                    ParentDest = Fonctions.TypeDeParent.Reseau.ToString()
                Else
                    Throw New MyErreurException("La couche de réseaux " & Op.Args("DEST_RESEAUX").GetString() & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("DEST_POINTS").IsInit Then
                Dim PP As MyVilles = mCC.mCarte.mListeCouches(Op.Args("DEST_POINTS").GetString())
                If PP IsNot Nothing Then
                    GRDest = Op.Args("DEST_POINTS").GetString()
                    ParentDest = Fonctions.TypeDeParent.Point.ToString()
                Else
                    Throw New MyErreurException("La couche de points " & Op.Args("DEST_POINTS").GetString() & " n'existe pas.", Op)
                End If
            Else
                GRDest = ""
                ParentDest = Fonctions.TypeDeParent.Carte.ToString()
            End If

            AjouterFlux(Fichier, ID, IDOri, IDDest, Valeur, GROri, ParentOri, GRDest, ParentDest)
        End Sub

        ''' <summary>
        ''' Builds a flow layer from a .selrazo table. The layer is registered under the file's base
        ''' name. If that key is taken, a counter is appended, starting at 0. For example,
        ''' "migr.selrazo" gives "migr", then "migr0", then "migr1".
        ''' </summary>
        Private Sub AjouterFlux(Fichier As String, ID As String, IDOri As String, IDDest As String, Valeur As String, GROri As String, ParentOri As String, GRDest As String, ParentDest As String)
            Dim coucheFlux As MyFlux

            ' The file name must contain a dot. LastIndexOf would return -1 otherwise, and
            ' Substring(0, -1) would throw.
            Dim LF As New FileInfo(Fichier)
            Dim nomBase As String = LF.Name.Substring(0, LF.Name.LastIndexOf("."))
            Dim cle As String = nomBase
            Dim cpt As Integer = 0
            ' The layer is registered under a free key before it is filled, so the loop only has
            ' to find a name that mListeCouches does not hold yet.
            While mCC.mCarte.mListeCouches.CleExiste(cle)
                cle = nomBase & cpt.ToString()
                cpt += 1
            End While
            coucheFlux = New MyFlux
            mCC.mCarte.mListeCouches.Add(cle, coucheFlux)

            ' A temporary table opened on the same file supplies the column indices. Those indices
            ' stay valid for the layer's own TableSELRAZO, which is opened below on that same
            ' file.
            Dim TM As New MyTable
            TM.Fichier = Fichier

            Dim Vs As Parseur.MyVariables = TM.VariablesAttributs
            Dim indiceVarID As Integer = Vs.IndiceVariable(ID)
            Dim indiceVarIDOri As Integer = Vs.IndiceVariable(IDOri)
            Dim indiceVarIDDest As Integer = Vs.IndiceVariable(IDDest)
            ' -1 marks the absence of a value variable; only a non-negative index is handed to
            ' SetValeurIndex.
            Dim indiceVarValeur As Integer = -1
            If Valeur <> "" Then
                indiceVarValeur = Vs.IndiceVariable(Valeur)
            End If

            Dim LigneCourante As String()
            Dim i As Integer
            ' Each row of the table becomes one MyFlu, rows 1 to TM.N. Its identifier comes from
            ' the VARID column and its IndexPostionDansFichier keeps the 1-based row number.
            For i = 1 To TM.N
                LigneCourante = TM.RecupLigneTexte(i)
                ' Reusing the ID parameter is harmless: the column index was taken from it before
                ' the loop, and after the loop it only holds the last row's identifier.
                ID = LigneCourante(indiceVarID)
                Dim Flux As New MyFlu
                Flux.Identifiant = ID
                Flux.IndexPostionDansFichier = i
                Flux.IsDessine = False
                coucheFlux.Add(Flux)
            Next
            ' The layer is attached to the map and gets its own attribute table and imported
            ' variables. Only then are the ID, origin, destination and value columns set, with the
            ' origin and destination parent types parsed back from their names.
            coucheFlux.SetParentCarte(mCC.mCarte)

            coucheFlux.TableSELRAZO = New MyTable
            coucheFlux.TableSELRAZO.Fichier = TM.Fichier
            coucheFlux.Variables = New MyVariables
            coucheFlux.Variables.AddImport(coucheFlux.TableSELRAZO.VariablesAttributs)
            coucheFlux.SetIDIndex(indiceVarID)

            coucheFlux.SetIDOriIndex(indiceVarIDOri, [Enum].Parse(GetType(Fonctions.TypeDeParent), ParentOri, True), GROri)
            coucheFlux.SetIDDestIndex(indiceVarIDDest, [Enum].Parse(GetType(Fonctions.TypeDeParent), ParentDest, True), GRDest)
            If indiceVarValeur > -1 Then
                coucheFlux.SetValeurIndex(indiceVarValeur)
            End If
            ' Only the temporary table is closed. The layer keeps its own TableSELRAZO open on the
            ' same file.
            TM.CloseTable()

        End Sub


        ''' <summary>
        ''' Removes one layer chosen by the first argument present: POLYGONE, RESEAU, POINT, then
        ''' FLUX. A name not found in mListeCouches is only a warning.
        ''' </summary>
        Private Sub GestionSUPPRIMERCOUCHE(Op As MyOption)
            'pour supprimer une couche
            Dim coucheFlux As MyFlux
            Dim coucheReseaux As MyReseaux
            Dim couchePoints As MyVilles
            Dim couchePolygones As MyPolygones

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
            End If
            If Op.IsInit Then
                ' A polygon layer is removed as soon as it is found.
                If Op.Args("POLYGONE").IsInit Then
                    couchePolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString)
                    If couchePolygones IsNot Nothing Then
                        mCC.mCarte.mListeCouches.Remove(Op.Args("POLYGONE").GetString)
                    Else
                        Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString() & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("RESEAU").IsInit Then
                    ' Network, point and flow layers are removed only when they have a
                    ' TableSELRAZO. A layer found without one stays in the list and nothing is
                    ' logged.
                    coucheReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString)
                    If coucheReseaux IsNot Nothing Then
                        If coucheReseaux.TableSELRAZO IsNot Nothing Then
                            mCC.mCarte.mListeCouches.Remove(Op.Args("RESEAU").GetString)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString() & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("POINT").IsInit Then
                    couchePoints = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString)
                    If couchePoints IsNot Nothing Then
                        If couchePoints.TableSELRAZO IsNot Nothing Then
                            mCC.mCarte.mListeCouches.Remove(Op.Args("POINT").GetString)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString() & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("FLUX").IsInit Then
                    coucheFlux = mCC.mCarte.mListeCouches(Op.Args("FLUX").GetString)
                    If coucheFlux IsNot Nothing Then
                        If coucheFlux.TableSELRAZO IsNot Nothing Then
                            mCC.mCarte.mListeCouches.Remove(Op.Args("FLUX").GetString)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de flux " & Op.Args("FLUX").GetString() & " n'existe pas.", Op)
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Makes the layer chosen by GetCoucheFactory the object shown in the control's panel by
        ''' passing its parent type and name to SetPanelObjet. If the named layer does not exist,
        ''' nothing happens.
        ''' </summary>
        Private Sub GestionACTIVERCOUCHE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
            End If

            Dim GC As MyCoucheFactory = GetCoucheFactory(Op)
            If GC IsNot Nothing Then
                mCC.SetPanelObjet(GC.TypeParent, GC.NomCouche)
            End If

        End Sub

        ''' <summary>
        ''' Sets the identifier variable of the target layer. The name must exist in the layer's
        ''' attribute table (looked up in upper case) and IsIDVar must accept that column, which the
        ''' error text calls having no duplicates.
        ''' </summary>
        Private Sub GestionSETID(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'identifiant.", Op)
            End If

            If Op.IsInit Then
                Try
                    Dim GC As MyCoucheFactory
                    Dim v1 As String
                    If Op.Args("VAR").IsInit Then
                        v1 = Op.Args("VAR").GetString
                    Else
                        Throw New MyErreurException("L'option SETID requiert la définition d'une variable avec l'argument VAR.", Op)
                    End If


                    GC = GetCoucheFactory(Op)
                    ' A target without an attribute table is skipped silently.
                    If GC.TableSELRAZO IsNot Nothing Then
                        Dim Vs As Parseur.MyVariables = GC.TableSELRAZO.VariablesAttributs
                        ' The checks use the upper-case name, but SetIDVar receives VAR as it was
                        ' written.
                        If Vs.VariableExiste(v1.ToUpper) Then
                            If Base.MyFichier.IsIDVar(GC.TableSELRAZO.Fichier, Vs.IndiceVariable(v1.ToUpper)) Then
                                GC.SetIDVar(v1)
                            Else
                                Throw New MyErreurException("La variable " & v1 & " ne peut pas être définie comme identifiant car elle possède des doublons", Op)
                            End If

                        Else
                            Throw New MyErreurException("La variable " & v1 & " n'existe pas dans la table " & GC.TableSELRAZO.Fichier, Op)
                        End If
                    End If
                Catch ex As MyErreurException
                    Throw ex
                Catch ex2 As MyAttentionException
                    Throw ex2
                Catch ex As Exception
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETID, " & vbCrLf & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Left-joins an external .selrazo table onto the target layer's attribute table. VARID
        ''' names the join column of the external table and must have no duplicates there.
        ''' </summary>
        Private Sub GestionJOINTUREFICHIER(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas joindre de fichier.", Op)
            End If
            Dim arg As MyArg = Op.Args("FICHIER")
            Dim Table As MyTable
            Dim tableFic As String
            If arg.IsInit Then
                tableFic = Config.Fonctions.RenvoiFichier(arg.GetString(), "selrazo", False)
                If File.Exists(tableFic) = False Then
                    Throw New MyErreurException("La table Cynorel " & arg.GetString() & " n'existe pas", Op)
                End If
            End If
            Dim ID As String
            If Op.Args("VARID").IsInit Then
                ID = Op.Args("VARID").GetString()
            Else
                Throw New MyErreurException("Vous devez définir une clé de jointure (VARID) pour la table " & arg.GetString(), Op)
            End If
            Table = New MyTable
            Table.Fichier = tableFic
            ' The column is looked up and checked in upper case, and the upper-case name is passed
            ' on to OuvreValeurs.
            If Table.VariablesAttributs.VariableExiste(ID.ToUpper) Then
                If Base.MyFichier.IsIDVar(tableFic, Table.VariablesAttributs.IndiceVariable(ID.ToUpper)) Then
                    ' The panel is set to the map before the join. OuvreValeurs still chooses its
                    ' own target through GetCoucheFactory, from the same option.
                    mCC.SetPanelObjet(Fonctions.TypeDeParent.Carte, "")
                    OuvreValeurs(Op, tableFic, ID.ToUpper)

                Else
                    Throw New MyErreurException("La table " & arg.GetString() & " possède des doublons pour la variable " & ID, Op)
                End If
            Else
                Throw New MyErreurException("La variable " & ID & " n'appartient pas à la table " & arg.GetString(), Op)
            End If
        End Sub


        ''' <summary>
        ''' Runs the join for the target of GetCoucheFactory. The target must already have an
        ''' identifier column (IDIndex of 0 or more) and an attribute table.
        ''' </summary>
        Private Sub OuvreValeurs(Op As MyOption, Table As String, ID As String)
            'Attention, le paramètre ID sera le nom d'un champs de la table en cours d'ouverture
            'il ne s'agit pas d'afficher des valeurs d'analyse, mais seulement d'extraire des valeurs depuis une table.
            Dim GC As MyCoucheFactory = GetCoucheFactory(Op)
            If GC.IDIndex < 0 Then
                Throw New MyErreurException("Aucune clé n'est définie", Op)
            End If
            If GC.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table .selrazo n'est associée au fond de carte." & vbCrLf & "ERREUR:" & vbTab & "Vous devez enregistrer le fond de carte et le réouvrir", Op)
            End If
            ' The key name is read before the table is closed, while mVariables is still
            ' available.
            Dim VarOrigineNom As String = GC.TableSELRAZO.mVariables(GC.IDIndex).Nom

            ' The target's table is closed before the join runs and is reopened afterwards.
            GC.TableSELRAZO.CloseTable()
            Dim TA As New MyTable
            TA.Fichier = Table

            ' SetHandle and RemoveHandle bracket the join with the control; a join that throws
            ' leaves the method before RemoveHandle.
            Base.MyFichier.SetHandle(mCC)
            Base.MyFichier.JointureGaucheID(GC, TA, VarOrigineNom, ID, True)
            Base.MyFichier.RemoveHandle(mCC)
            ' Setting Fichier is how tables are opened throughout this class. Assigning the same
            ' path reopens the table closed above so its variables can be read again after the
            ' join.
            GC.TableSELRAZO.Fichier = GC.TableSELRAZO.Fichier
            ' The layer's variable list is rebuilt from the reopened table's attributes.
            GC.Variables.Dispose()
            GC.Variables.AddImport(GC.TableSELRAZO.VariablesAttributs)
            ' The panel shows the target's parent type, and its layer name unless the target is
            ' the map itself. The data view is then refreshed and rebound.
            mCC.mPanelDC.ListeGroupe.Text = GC.TypeParent.ToString
            If GC.TypeParent <> Fonctions.TypeDeParent.Carte Then
                mCC.mPanelDC.NomGroupe.Text = GC.NomCouche
            End If
            mCC.onAfficheDonnees(mCC, GC.TableSELRAZO.Fichier)
            mCC.DataBind(True)
            mCC.DCBind()
        End Sub

        ''' <summary>
        ''' Applies a named colour scheme to the target's classes. A missing target stops the
        ''' procedure, and a target without Intervals is skipped silently.
        ''' </summary>
        Private Sub GestionSCHEMACOULEURS(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
            End If

            Dim GC As MyCoucheFactory = GetCoucheFactory(Op)
            If GC Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If

            If GC.Intervals IsNot Nothing Then
                If Op.Args("SCHEMA").IsInit Then
                    Dim schemaCoul As String = Op.Args("SCHEMA").GetString
                    ' An unknown scheme name is not an error: it is logged and the scheme "DEFAUT"
                    ' is used. The presence of INVERSE alone selects the reversed order.
                    If MySchemaCouleurs.Instance.ContainsKey(schemaCoul) = False Then
                        onInfoLogATTENTION("Le schéma de couleur " & schemaCoul & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        schemaCoul = "DEFAUT"
                    End If
                    GC.OuvreSchemaCouleur(schemaCoul, False, Op.Args("INVERSE").IsInit)
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chooses the analysed variable of the target. A missing VAR argument or an unknown
        ''' variable is only a warning. A missing target or a target without an attribute table
        ''' stops the procedure.
        ''' </summary>
        Private Sub GestionSETVARANALYSE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
            End If

            Dim GC As MyCoucheFactory
            Dim v1 As String

            If Op.Args("VAR").IsInit Then
                v1 = Op.Args("VAR").GetString
            Else
                Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
            End If


            GC = GetCoucheFactory(Op)
            If GC Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If
            If GC.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If

            ' The variable is looked up and set in upper case, so VAR is matched regardless of
            ' case.
            Dim var As Parseur.MyVariable = GC.TableSELRAZO.VariablesAttributs.Variable(v1.ToUpper)
            If var IsNot Nothing Then
                GC.SetValeurVar(v1.ToUpper, False, False)
            Else
                Throw New MyAttentionException("La variable " & v1 & " n'existe pas dans la table " & GC.TableSELRAZO.Fichier, Op)
            End If
        End Sub

        ''' <summary>
        ''' Builds the classes of the target's analysis variable without redrawing; the redraw comes
        ''' at the end of SetProcOptions.
        ''' </summary>
        Private Sub GestionANALYSE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
            End If

            Dim GC As MyCoucheFactory

            GC = GetCoucheFactory(Op)
            If GC Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If
            If GC.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If


            ' Only one discretisation is applied, by priority Q7, Q6, Q5, Q4, then PERSO. With
            ' both Q4 and Q6 present, Q6 is used. PERSO without a value falls back to the "DEFAUT"
            ' name.
            If Op.Args("Q7").IsInit Then
                GC.CreeClasseQuartilesSansRedraw("Q7")
            ElseIf Op.Args("Q6").IsInit Then
                GC.CreeClasseQuartilesSansRedraw("Q6")
            ElseIf Op.Args("Q5").IsInit Then
                GC.CreeClasseQuartilesSansRedraw("Q5")
            ElseIf Op.Args("Q4").IsInit Then
                GC.CreeClasseQuartilesSansRedraw("Q4")
            ElseIf Op.Args("PERSO").IsInit Then
                GC.CreeClasseQuartilesSansRedraw(Op.Args("PERSO").GetString("DEFAUT"))
            Else
                Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
            End If


        End Sub

        ''' <summary>
        ''' Exports the map to image or map files. FICHIER reads "LIB.NAME", where LIB is a key of
        ''' the configured libraries and NAME the base file name. One file is written for each
        ''' format flag present.
        ''' </summary>
        Private Sub GestionSAUVER(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de sauvegarde.", Op)
            End If

            If Op.IsInit Then
                ' The map is drawn before exporting, so the files reflect every option run so far,
                ' even after NOREDRAW.
                mCC.mCarte.ReDraw()
                Dim Arg As String = Op.Args("FICHIER").GetString()
                Dim ext, ext2 As ArrayList
                Dim rep, raci As String
                rep = ""
                raci = ""
                ' The split is at the first dot found after position 0. "SORTIES.carte1" gives the
                ' library "SORTIES" and the name "carte1". A name with no dot, or starting with
                ' one, is written to the "WORK" library with the whole argument as its name.
                If Arg.IndexOf(".") > 0 Then
                    rep = Arg.Substring(0, Arg.IndexOf("."))
                    raci = Arg.Substring(Arg.IndexOf(".") + 1)
                Else
                    rep = "WORK"
                    raci = Arg
                End If

                ' ext2 collects the extensions, in the order BMP, JPG, GIF, TIFF, PNG, WMF, EMF,
                ' SVG, MIC. ext is filled in step, with Nothing for the formats that have no
                ' ImageFormat.
                ext = New ArrayList()
                ext2 = New ArrayList()

                If Op.Args("BMP").IsInit Then
                    ext2.Add(".BMP")
                    ext.Add(System.Drawing.Imaging.ImageFormat.Bmp)
                End If
                If Op.Args("JPG").IsInit Then
                    ext2.Add(".JPG")
                    ext.Add(System.Drawing.Imaging.ImageFormat.Jpeg)
                End If
                If Op.Args("GIF").IsInit Then
                    ext2.Add(".GIF")
                    ext.Add(System.Drawing.Imaging.ImageFormat.Gif)
                End If
                If Op.Args("TIFF").IsInit Then
                    ext2.Add(".TIFF")
                    ext.Add(System.Drawing.Imaging.ImageFormat.Tiff)
                End If
                If Op.Args("PNG").IsInit Then
                    ext2.Add(".PNG")
                    ext.Add(System.Drawing.Imaging.ImageFormat.Png)
                End If
                If Op.Args("WMF").IsInit Then
                    ext2.Add(".WMF")
                    ext.Add(Nothing)
                End If
                If Op.Args("EMF").IsInit Then
                    ext2.Add(".EMF")
                    ext.Add(Nothing)
                End If
                If Op.Args("SVG").IsInit Then
                    ext2.Add(".SVG")
                    ext.Add(Nothing)
                End If
                If Op.Args("MIC").IsInit Then
                    ext2.Add(".MIC")
                    ext.Add(Nothing)
                End If

                ' Each file goes to the library folder combined with name plus extension. With PNG
                ' and SVG set, "SORTIES.carte1" yields carte1.PNG and carte1.SVG in the SORTIES
                ' folder. A failed export is only logged and the next format is still tried.
                For i As Integer = 0 To ext2.Count - 1
                    Dim ex As String = ext2(i)
                    Dim t1 As String = Config.Déclarations.CONFIG.GENERAL.mLibs(rep)
                    Dim Fichier As String = IO.Path.Combine(t1, raci & ex)
                    If Selrazo.Carte.Formes.Divers.ExportImage.Exporter(Fichier, mCC.mCarte, True) Then
                        onInfoLogNOTE("Exportation vers " & rep & "." & raci & ex)
                    Else
                        onInfoLogATTENTION("Echec de l'exportation vers " & rep & "." & raci & ex)
                    End If

                Next
            End If
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Sets the map's drawing rectangle. Each of LEFT, TOP, WIDTH and HEIGHT defaults to the
        ''' current value. Giving only WIDTH 800 keeps X, Y and the height, and changes just the
        ''' width.
        ''' </summary>
        Private Sub GestionPOSITIONCARTE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas positionner les éléments.", Op)
            End If

            If Op.IsInit Then
                Dim iLEFT As Integer = Op.Args("LEFT").GetInteger(mCC.mCarte.mCadreDessin.X)
                Dim iTOP As Integer = Op.Args("TOP").GetInteger(mCC.mCarte.mCadreDessin.Y)
                Dim iWIDTH As Integer = Op.Args("WIDTH").GetInteger(mCC.mCarte.mCadreDessin.Width)
                Dim iHEIGHT As Integer = Op.Args("HEIGHT").GetInteger(mCC.mCarte.mCadreDessin.Height)

                If Op.IsMessages Then
                    onInfoLog(Op.GetMessages)
                End If

                mCC.mCarte.SetCadreDessin(New Rectangle(iLEFT, iTOP, iWIDTH, iHEIGHT))
                ' With ISADJUST the ratio is adjusted after the new rectangle is set, again
                ' without redrawing.
                If Op.Args("ISADJUST").IsInit Then
                    mCC.mCarte.AjusterRapportSansRedraw()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resizes the map frame. A missing WIDTH or HEIGHT keeps the current mWidth or mHeight,
        ''' and the change is applied without redrawing.
        ''' </summary>
        Private Sub GestionTAILLECADRE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir la taille du cadre.", Op)
            End If

            If Op.IsInit Then
                Dim iWIDTH As Integer = Op.Args("WIDTH").GetInteger(mCC.mCarte.mWidth)
                Dim iHEIGHT As Integer = Op.Args("HEIGHT").GetInteger(mCC.mCarte.mHeight)

                If Op.IsMessages Then
                    onInfoLog(Op.GetMessages)
                End If
                mCC.mCarte.SetTailleCadreSansRedraw(iWIDTH, iHEIGHT)
            End If
        End Sub


        ''' <summary>
        ''' Sets a label set for the target returned by GetIEtiquettable. A missing target stops the
        ''' procedure, while other failures only log a warning.
        ''' </summary>
        Private Sub GestionSETETIQUETTES(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'étiquettes.", Op)
            End If

            Dim IE As Couches.IEtiquettes
            If Op.IsInit Then
                Try
                    Dim IETIQ As IEtiquettable = GetIEtiquettable(Op)
                    If IETIQ Is Nothing Then
                        Throw New MyErreurException("Aucune couche n'est définie pour y associer des étiquettes.", Op)
                    End If

                    ' With an ID, an existing label set stored under that key is reused. Otherwise
                    ' a new one is created for the target and stored under that key, with IE.ID
                    ' taken from the argument's Texte.
                    If Op.Args("ID").IsInit Then
                        If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString()) Then
                            IE = mCC.mCarte.mEtiquettes.Item(Op.Args("ID").GetString())
                        Else
                            IE = Couches.MyEtiquettes.GetNewEtiquettes(IETIQ)
                            IE.ID = Op.Args("ID").Texte
                            mCC.mCarte.mEtiquettes.Add(Op.Args("ID").GetString(), IE)
                        End If
                    End If
                    ' Without a usable set, a new one is made and stored under a free ID. The same
                    ' happens when the set found by ID belongs to another object, so a label set
                    ' is never moved from one object to another.
                    If IE Is Nothing Then
                        IE = Couches.MyEtiquettes.GetNewEtiquettes(IETIQ)
                        IE.ID = mCC.mCarte.mEtiquettes.GetFreeID
                        mCC.mCarte.mEtiquettes.Add(IE.ID, IE)
                    ElseIf IE.ParentObjet IsNot IETIQ Then
                        IE = Couches.MyEtiquettes.GetNewEtiquettes(IETIQ)
                        IE.ID = mCC.mCarte.mEtiquettes.GetFreeID
                        mCC.mCarte.mEtiquettes.Add(IE.ID, IE)
                    End If

                    ' The text settings are parsed from the option, starting from the set's
                    ' current text.
                    IE.T = MyTexte.GetTexteFromOption(Op, IE.T)
                    mCC.mCarte.mEtiquettes.Add(mCC.mCarte.mEtiquettes.GetFreeID, IE)

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETETIQUETTES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Attaches a statistics report to the target. The target is chosen by CARTE, POLYGONE,
        ''' RESEAU, POINT or FLUX, in that order, and defaults to the map. An unknown layer name or
        ''' a target without an attribute table stops the procedure.
        ''' </summary>
        Private Sub GestionRAPPORTSTAT(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de rapport statistique.", Op)
            End If

            Dim L As ArrayList
            Dim IC As IRapportable
            Dim v As Parseur.MyVariable
            If Op.IsInit Then
                Try
                    Dim centrX, centrY As Integer
                    If Op.Args("CARTE").IsInit Then
                        IC = mCC.mCarte
                    ElseIf Op.Args("POLYGONE").IsInit Then
                        Dim couchePolygones As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString())
                        If couchePolygones IsNot Nothing Then
                            IC = couchePolygones
                        End If
                    ElseIf Op.Args("RESEAU").IsInit Then
                        Dim coucheReseaux As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString())
                        If coucheReseaux IsNot Nothing Then
                            IC = coucheReseaux
                        End If
                    ElseIf Op.Args("POINT").IsInit Then
                        Dim couchePoints As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString())
                        If couchePoints IsNot Nothing Then
                            IC = couchePoints
                        End If
                    ElseIf Op.Args("FLUX").IsInit Then
                        Dim coucheFlux As MyFlux = mCC.mCarte.mListeCouches(Op.Args("FLUX").GetString())
                        If coucheFlux IsNot Nothing Then
                            IC = coucheFlux
                        End If
                    Else
                        IC = mCC.mCarte
                    End If

                    If IC Is Nothing Then
                        Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
                    End If

                    If IC.TableSELRAZO Is Nothing Then
                        Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
                    End If


                    L = New ArrayList()

                    ' With an ID argument, no variable or statistic is gathered: v stays Nothing
                    ' and L stays empty, and only the ID and the centre are passed on.
                    If Op.Args("ID").IsInit Then

                    Else
                        ' Without an ID, VAR is required and must be an attribute of the target's
                        ' table.
                        If Op.Args("VAR").IsInit Then
                            v = IC.TableSELRAZO.VariablesAttributs.Variable(Op.Args("VAR").GetString)
                            If v Is Nothing Then
                                Throw New MyErreurException("La variable " & Op.Args("VAR").GetString & " n'appartient pas à la table d'attributs.", Op)
                            End If
                        Else
                            Throw New MyErreurException("Aucune variable n'est définie pour afficher le rapport statistique.", Op)
                        End If

                        ' Each flag adds an entry "Label:key:digit", in the order SOMME, N, MIN,
                        ' MAX, MOYENNE, STD, VARIANCE. With SOMME and MOYENNE, L holds
                        ' "Somme:somme:1" then "Moyenne:moyenne:1". N is the only entry whose last
                        ' field is 0.
                        If Op.Args("SOMME").IsInit Then
                            L.Add("Somme:somme:1")
                        End If
                        If Op.Args("N").IsInit Then
                            L.Add("N:n:0")
                        End If
                        If Op.Args("MIN").IsInit Then
                            L.Add("Minimum:min:1")
                        End If
                        If Op.Args("MAX").IsInit Then
                            L.Add("Maximum:max:1")
                        End If
                        If Op.Args("MOYENNE").IsInit Then
                            L.Add("Moyenne:moyenne:1")
                        End If
                        If Op.Args("STD").IsInit Then
                            L.Add("Ecart-type:std:1")
                        End If
                        If Op.Args("VARIANCE").IsInit Then
                            L.Add("Variance:variance:1")
                        End If
                    End If

                    ' The report centre defaults to 150, 100 when CENTREX or CENTREY is absent.
                    centrX = Op.Args("CENTREX").GetInteger(150)
                    centrY = Op.Args("CENTREY").GetInteger(100)
                    IC.SetRapportStatistique(Op.Args("ID").GetString(), v, L, centrX, centrY, False)

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option RAPPORTSTAT, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Adds, edits, removes or saves a map title. Every failure inside, whatever its kind, is
        ''' only logged as a warning, so a wrong TITRE option never stops the procedure.
        ''' </summary>
        Private Sub GestionTITRE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)
            End If

            Dim f As String
            Dim tf As String
            Dim pTitre As System.Drawing.Point
            Dim iID As Integer
            Dim Titr As Titres.MyTitre2
            Dim Titr1 As Titres.MyTitre2
            Dim nouv As Boolean
            If Op.IsInit Then
                Try
                    ' FICHIER names a predefined title in XML, and FICHIERTXT a text file used as
                    ' the title text. TITREID defaults to -1, meaning no existing title, and the
                    ' position defaults to 0, 0.
                    f = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(), "xml", False)
                    tf = Config.Fonctions.RenvoiFichier(Op.Args("FICHIERTXT").GetString(), ".selrazo", False)
                    iID = Op.Args("TITREID").GetInteger(-1)
                    pTitre = New Point(Op.Args("POSITIONX").GetInteger(0), Op.Args("POSITIONY").GetInteger(0))
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If
                    ' CLEAR empties the title list before anything else, so with CLEAR a TITREID
                    ' can no longer match an existing title.
                    If Op.Args("CLEAR").IsInit Then
                        mCC.mCarte.mTitre2.Clear()
                    End If
                    ' A predefined title is either appended (AJOUTER) or copied onto the title at
                    ' TITREID. It is copied only when that index lies between 0 and Count - 1;
                    ' otherwise the loaded title is dropped.
                    If File.Exists(f) Then 'titre prédéfini

                        Titr = New Titres.MyTitre2()
                        Titr.SetOpenXML(f)
                        If Op.Args("AJOUTER").IsInit Then
                            mCC.mCarte.mTitre2.Add(Titr)
                        Else
                            If iID > -1 And iID < mCC.mCarte.mTitre2.Count Then
                                Titr1 = mCC.mCarte.mTitre2(iID)
                                Titr1.GetProprietesFrom(Titr)
                            End If
                        End If
                    Else 'titre non prédéfini

                        ' A valid TITREID with SUPPRIMER removes that title and ends the method.
                        ' Without SUPPRIMER the title is edited in place, and an empty slot is
                        ' replaced by a new title.
                        If iID > -1 And iID < mCC.mCarte.mTitre2.Count Then
                            If Op.Args("SUPPRIMER").IsInit Then
                                mCC.mCarte.mTitre2.Remove(iID)
                                Return
                            Else
                                Titr = mCC.mCarte.mTitre2(iID)
                                nouv = False
                                If Titr Is Nothing Then
                                    Titr = New Titres.MyTitre2()
                                    nouv = True
                                    onInfoLogATTENTION("Le titre " & iID.ToString() & " n'existe pas, un nouveau titre va donc être créé.")
                                End If
                            End If
                        ElseIf Op.Args("AJOUTER").IsInit Then
                            Titr = New Titres.MyTitre2()
                            nouv = True
                        ElseIf Not Op.Args("SAVEAS").IsInit Then
                            ' When neither TITREID nor AJOUTER applies, Titr stays Nothing. Its
                            ' first use below then throws, and the outer Catch turns that into a
                            ' warning.
                            onInfoLogATTENTION("Vous devez spécifier un des arguments SUPPRIMER, AJOUTER ou TITREID à l'option TITRE.")
                        End If


                        ' A named predefined text replaces the title's text object when it exists
                        ' in MyTextes; an unknown name is only logged.
                        If Op.Args("TEXTENOM").IsInit Then
                            If MyTextes.Instance.ContainsKey(Op.Args("TEXTENOM").GetString) Then
                                Titr.mT = MyTextes.Instance().Item(Op.Args("TEXTENOM").GetString)
                            Else
                                onInfoLogATTENTION("Le texte prédéfini " & Op.Args("TEXTENOM").GetString & " n'existe pas.")
                            End If
                        End If

                        ' A text file takes precedence over TEXTE. It is read with the configured
                        ' .selrazo encoding and shared for read/write so it can be open elsewhere.
                        ' Files of 32000 bytes or more are not read, and the text becomes "Fichier
                        ' trop long".
                        If File.Exists(tf) Then
                            Dim file As Stream = New FileStream(tf, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                            Dim sr As StreamReader = New StreamReader(file, System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))
                            Dim sdtfic As String
                            If file.Length < 32000 Then
                                sdtfic = sr.ReadToEnd()
                            Else
                                sdtfic = "Fichier trop long"
                            End If

                            Titr.mT.MacroTexte = sdtfic
                            Titr.mT.Texte = sdtfic

                        ElseIf Op.Args("TEXTE").IsInit Then
                            Titr.mT.MacroTexte = Op.Args("TEXTE").GetString
                            Titr.mT.Texte = Op.Args("TEXTE").GetString
                        End If
                        ' The title is re-centred on the requested point, keeping its size. A 200
                        ' by 50 title placed at 400, 300 gets the rectangle 300, 275, 200, 50.
                        Titr.mBounds = New Rectangle(CInt(pTitre.X - Titr.mBounds.Width / 2), CInt(pTitre.Y - Titr.mBounds.Height / 2), CInt(Titr.mBounds.Width), CInt(Titr.mBounds.Height))
                        ' A new title joins the list only when TEXTE was given, even if its text
                        ' came from FICHIERTXT or TEXTENOM.
                        If nouv Then
                            If Op.Args("TEXTE").IsInit Then
                                mCC.mCarte.mTitre2.Add(Titr)
                            Else
                                onInfoLogATTENTION("Pour créer un nouveau titre, vous devez définir l'argument TEXTE.")
                            End If
                        End If
                        ' SAVEAS writes the title to an XML file resolved with the "xml"
                        ' extension, whether it was new, edited or left unadded.
                        If Op.Args("SAVEAS").IsInit Then
                            Titr.SaveXML(Config.Fonctions.RenvoiFichier(Op.Args("SAVEAS").GetString(), "xml", False))
                        End If
                    End If
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option TITRE, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Sets up diagrams for one numeric variable of the target. The target is chosen by CARTE,
        ''' POLYGONE, RESEAU or POINT, in that order, and defaults to the map. It then sets the
        ''' diagram type and recomputes the statistics.
        ''' </summary>
        Private Sub GestionDIAGRAMMES(Op As MyOption)
            Dim vsup As MyVariables
            Dim fichTable As String

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de diagrammes.", Op)
            End If

            If Op.IsInit Then
                ' This Try has a single catch-all, so even the MyErreurException thrown inside,
                ' for instance for a missing VAR, ends up as a warning and the procedure
                ' continues.
                Try
                    Dim couchePolygones As MyPolygones
                    Dim coucheReseaux As MyReseaux
                    Dim couchePoints As MyVilles
                    Dim typ As Couches.Diagrammes.MyGraphs.TypeDiagramme
                    Dim varNom As String

                    Dim vars As MyVariables
                    Dim V As MyVariable
                    If Op.Args("VAR").IsInit Then
                        varNom = Op.Args("VAR").GetString
                    Else
                        Throw New MyErreurException("L'option DIAGRAMMES requiert la définition d'une variable avec l'argument VAR.", Op)
                    End If


                    ' vsup holds the target's candidate supplementary variables, which the
                    ' messages below call the numeric ones. vars holds the full variable set where
                    ' the chosen variable is edited.
                    If Op.Args("CARTE").IsInit Then
                        vsup = mCC.mCarte.Variables.GetVarsSupPotentielles
                        vars = mCC.mCarte.Variables
                        fichTable = mCC.mCarte.TableSELRAZO.Fichier
                    ElseIf Op.Args("POLYGONE").IsInit Then
                        couchePolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString)
                        If couchePolygones IsNot Nothing Then
                            ' A layer without an attribute table leaves vsup Nothing, which leads
                            ' to the "vous devez l'enregistrer" error below.
                            If couchePolygones.TableSELRAZO IsNot Nothing Then
                                vsup = couchePolygones.Variables.GetVarsSupPotentielles
                                vars = couchePolygones.Variables
                                fichTable = couchePolygones.TableSELRAZO.Fichier
                            End If

                        Else
                            Throw New MyErreurException("La couche de polygônes " & Op.Args("POLYGONE").GetString() & " n'existe pas.", Op)
                        End If
                    ElseIf Op.Args("RESEAU").IsInit Then
                        coucheReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString)
                        If coucheReseaux IsNot Nothing Then
                            If coucheReseaux.TableSELRAZO IsNot Nothing Then
                                vsup = coucheReseaux.Variables.GetVarsSupPotentielles
                                vars = coucheReseaux.Variables
                                fichTable = coucheReseaux.TableSELRAZO.Fichier
                            End If
                        Else
                            Throw New MyErreurException("La couche de réseaux " & Op.Args("RESEAU").GetString() & " n'existe pas.", Op)
                        End If
                    ElseIf Op.Args("POINT").IsInit Then
                        couchePoints = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString)
                        If couchePoints IsNot Nothing Then
                            If couchePoints.TableSELRAZO IsNot Nothing Then
                                vsup = couchePoints.Variables.GetVarsSupPotentielles
                                vars = couchePoints.Variables
                                fichTable = couchePoints.TableSELRAZO.Fichier
                            End If
                        Else
                            Throw New MyErreurException("La couche de points " & Op.Args("POINT").GetString() & " n'existe pas.", Op)
                        End If
                    Else
                        vsup = mCC.mCarte.Variables.GetVarsSupPotentielles
                        vars = mCC.mCarte.Variables
                        fichTable = mCC.mCarte.TableSELRAZO.Fichier
                    End If

                    If vsup Is Nothing Then
                        Throw New MyErreurException("La couche spécifiée ne possédent pas de table d'attributs associée, vous devez l'enregistrer.", Op)
                    End If

                    If vsup.Count = 0 Then
                        Throw New MyErreurException("La couche spécifiée ne possédent pas de variables de type numérique. Il est impossible pour le moment d'y associer des diagrammes.", Op)
                    End If

                    ' The variable must be one of the candidates, not merely a column of the
                    ' table.
                    If vsup.VariableExiste(varNom) = False Then
                        Throw New MyErreurException("La variable " & varNom & " n'appartient pas à la table d'attributs " & fichTable & ".", Op)
                    End If

                    V = vars.Variable(varNom)

                    ' Colours default to navy fill, black border and black hatching, and the hatch
                    ' style to BackwardDiagonal, whenever the arguments are absent.
                    V.mBack.Interieur.Col1 = Op.Args("COLOR").GetColor(Color.Navy)
                    V.mBack.Bord.Color1 = Op.Args("BORDERCOLOR").GetColor(Color.Black)
                    V.mBack.Interieur.Col2 = Op.Args("HATCHCOLOR").GetColor(Color.Black)
                    V.mBack.Interieur.TypeHachure = Op.Args("STYLEHACHURE").GetStyleHachure(Drawing2D.HatchStyle.BackwardDiagonal)
                    V.HauteurMax = Op.Args("HAUTEURMAX").GetInteger(500) / 10000 'diviser par 10000 pour contrer multiplication
                    V.LargeurMax = Op.Args("LARGEURMAX").GetInteger(500) / 10000 'diviser par 10000 pour contrer multiplication


                    ' The flags work by presence only. ISHACHURE and ISBORD switch hatching and
                    ' border on, ISVIDE switches the fill off, and MASQUER clears
                    ' IsVariableSupplementaire. OPACITE defaults to 100.
                    V.mBack.Interieur.IsHachure = Op.Args("ISHACHURE").IsInit

                    V.mBack.Bord.IsBord = Op.Args("ISBORD").IsInit
                    V.mBack.Interieur.IsBack = Not Op.Args("ISVIDE").IsInit
                    V.IsVariableSupplementaire = Not Op.Args("MASQUER").IsInit
                    V.mBack.Interieur.Opacite = Op.Args("OPACITE").GetInteger(100)
                    V.LargeurMax = Op.Args("LARGEURMAX").GetInteger(500)
                    V.HauteurMax = Op.Args("HAUTEURMAX").GetInteger(500)
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages())
                    End If

                    ' TYPEDIAGRAMME is parsed case-sensitively; an absent or unknown value gives
                    ' Disques.
                    Try
                        typ = [Enum].Parse(GetType(Couches.Diagrammes.MyGraphs.TypeDiagramme), Op.Args("TYPEDIAGRAMME").GetString(Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques.ToString))
                    Catch ex As Exception
                        typ = Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques
                    End Try
                    ' The type is set on the same target as above, using the same order of
                    ' arguments, before its statistics are recomputed.
                    If Op.Args("CARTE").IsInit Then
                        mCC.mCarte.Graphs.TypeGraph = typ
                        mCC.mCarte.CalculeSTATS()
                    ElseIf Op.Args("POLYGONE").IsInit Then
                        couchePolygones.Graphs.TypeGraph = typ
                        couchePolygones.CalculeSTATS()
                    ElseIf Op.Args("RESEAU").IsInit Then
                        coucheReseaux.Graphs.TypeGraph = typ
                        coucheReseaux.CalculeSTATS()
                    ElseIf Op.Args("POINT").IsInit Then
                        couchePoints.Graphs.TypeGraph = typ
                        couchePoints.CalculeSTATS()
                    Else
                        mCC.mCarte.Graphs.TypeGraph = typ
                        mCC.mCarte.CalculeSTATS()
                    End If

                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option DIAGRAMMES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If


        End Sub

        ''' <summary>
        ''' Sets the diagram legend of the target. The target is chosen by CARTE, POLYGONE, RESEAU
        ''' or POINT, in that order, and defaults to the map. An unknown layer, or a layer without
        ''' an attribute table and so without a legend, is only a warning.
        ''' </summary>
        Private Sub GestionLEGENDEDIAGRAMMES(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de légende de diagrammes.", Op)
            End If

            Dim L As MyGraphDiagrammeLegend
            If Op.IsInit Then
                Try
                    If Op.Args("CARTE").IsInit Then
                        L = mCC.mCarte.Graphs.GraphLegend
                    ElseIf Op.Args("POLYGONE").IsInit Then
                        Dim couchePolygones As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString())
                        If couchePolygones IsNot Nothing Then
                            If couchePolygones.TableSELRAZO IsNot Nothing Then
                                L = couchePolygones.Graphs.GraphLegend
                            End If
                        Else
                            Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString() & " n'existe pas.", Op)
                        End If
                    ElseIf Op.Args("RESEAU").IsInit Then
                        Dim coucheReseaux As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString())
                        If coucheReseaux IsNot Nothing Then
                            If coucheReseaux.TableSELRAZO IsNot Nothing Then
                                L = coucheReseaux.Graphs.GraphLegend
                            End If
                        Else
                            Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString() & " n'existe pas.", Op)
                        End If
                    ElseIf Op.Args("POINT").IsInit Then
                        Dim couchePoints As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString())
                        If couchePoints IsNot Nothing Then
                            If couchePoints.TableSELRAZO IsNot Nothing Then
                                L = couchePoints.Graphs.GraphLegend
                            End If
                        Else
                            Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString() & " n'existe pas.", Op)
                        End If
                    Else
                        L = mCC.mCarte.Graphs.GraphLegend
                    End If
                    If L IsNot Nothing Then
                        L.IsImbrique = Op.Args("ISIMBRIQUE").IsInit
                        ' The list of reference values defaults to "20,40,60,80,100", and commas
                        ' become semicolons, giving "20;40;60;80;100".
                        L.ListeValeurs = Op.Args("VALEURS").GetString("20,40,60,80,100").Replace(",", ";")
                        ' CENTREX and CENTREY default to the legend's current centre, converted to
                        ' Integer with CInt.
                        L.CenterGraph = New PointF(Op.Args("CENTREX").GetInteger(CInt(L.CenterGraph.X)), Op.Args("CENTREY").GetInteger(CInt(L.CenterGraph.Y)))
                        If Op.IsMessages() Then

                            onInfoLog(Op.GetMessages())
                        End If

                    Else
                        Throw New MyAttentionException("Aucune légende n'est associée aux diagrammes.", Op)
                    End If

                Catch ex As MyErreurException
                    Throw ex
                Catch ex2 As MyAttentionException
                    Throw ex2
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option LEGENDEDIAGRAMMES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Sets the class legend of the target, chosen as for LEGENDEDIAGRAMMES, with the arguments
        ''' of the LEGENDE option of PROC COUCHEMSH.
        ''' </summary>
        Private Sub GestionLEGENDE(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de légende.", Op)
            End If
            ' The map is the default target. The first of POLYGONE, RESEAU or POINT present
            ' replaces it, and a name not found in mListeCouches is only a warning.
            Dim IA As MyCoucheFactory = mCC.mCarte
            For Each Cle As String In {"POLYGONE", "RESEAU", "POINT"}
                If Op.Args(Cle).IsInit Then
                    IA = mCC.mCarte.mListeCouches(Op.Args(Cle).GetString())
                    If IA Is Nothing Then Throw New MyAttentionException("La couche " & Op.Args(Cle).GetString() & " n'existe pas.", Op)
                    Exit For
                End If
            Next
            ' The legend arguments are parsed by the COUCHEMSH procedure's shared routine, writing
            ' into the target's class legends.
            ClasseProcCOUCHEMSH.SetLegendeFromOption(IA.Intervals.mLegends, Op)
        End Sub

        ''' <summary>
        ''' Changes the bullet of a point layer named by GROUPE. A missing GROUPE or a name that is
        ''' not a point layer is only a warning.
        ''' </summary>
        Private Sub GestionPOINTS(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de points.", Op)
            End If
            If Op.IsInit Then
                Try
                    If Op.Args("GROUPE").IsInit = False Then
                        Throw New MyAttentionException("ERREUR:" & vbTab & "Vous devez spécifier un groupe de points ouvert avec l'option GROUPE.", Op)
                    End If
                    Dim couchePoints As MyVilles = mCC.mCarte.mListeCouches(Op.Args("GROUPE").GetString)

                    If couchePoints Is Nothing Then
                        Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString() & " n'est pas une couche de points.", Op)
                    End If
                    ' An unknown PUCE name leaves the current bullet unchanged without any log
                    ' line.
                    If MyPuces.Instance.ContainsKey(Op.Args("PUCE").GetString) Then
                        couchePoints.Puce.mPuce = MyPuces.Instance().Item(Op.Args("PUCE").GetString)
                    End If
                    If Op.IsMessages() Then
                        onInfoLog(Op.GetMessages())
                    End If
                    ' The layer-level bullet is copied to its items only after all arguments are
                    ' parsed.
                    couchePoints.ChangeProprietesItemsPuces()

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POINTS, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Restyles a polygon layer named by GROUPE from the fill and border arguments. The layer's
        ''' current background is the starting point, and the new interior and borders are then
        ''' pushed to every item.
        ''' </summary>
        Private Sub GestionPOLYGONES(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
            End If
            If Op.IsInit Then
                Try
                    If Op.Args("GROUPE").IsInit = False Then
                        Throw New MyAttentionException("Vous devez spécifier un groupe de polygônes ouvert avec l'option GROUPE.", Op)
                    End If
                    Dim couchePo As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("GROUPE").GetString)
                    If couchePo Is Nothing Then
                        Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString() & " n'est pas une couche de polygônes.", Op)
                    End If


                    couchePo.Back = MyBackground.GetFromOption(Op, couchePo.Back, True)
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If

                    couchePo.ChangeProprietesItemsInterieur()
                    couchePo.ChangeProprietesItemsBordures()

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POLYGONES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Restyles a network layer named by GROUPE. Unlike POINTS and POLYGONES, it looks the name
        ''' up in mCarte.Reseaux rather than in mListeCouches.
        ''' </summary>
        Private Sub GestionRESEAUX(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
            End If
            If Op.IsInit Then
                Try
                    If Op.Args("GROUPE").IsInit = False Then
                        Throw New MyAttentionException("Vous devez spécifier un groupe de réseaux ouvert avec l'option GROUPE.", Op)
                    End If
                    Dim coucheRe As MyReseaux = mCC.mCarte.Reseaux.Item(Op.Args("GROUPE").GetString())

                    If coucheRe Is Nothing Then
                        Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString() & " n'est pas une couche de réseaux.", Op)
                    End If

                    ' The line style is parsed from the option starting from the layer's current
                    ' Trait, then copied to the items' borders.
                    coucheRe.Trait = MyBord.GetBordFromOption(Op, coucheRe.Trait)
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If

                    coucheRe.ChangeProprietesItemsBordures()
                Catch ex As MyErreurException
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option RESEAUX, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Restyles a flow layer named by GROUPE, found through mCarte.Flux. Each argument defaults
        ''' to the current value, so only the arguments given change anything.
        ''' </summary>
        Private Sub GestionFLUX(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de flux.", Op)
            End If

            If Op.IsInit Then
                Try
                    If Op.Args("GROUPE").IsInit = False Then
                        Throw New MyAttentionException("Vous devez spécifier un groupe de flux ouvert avec l'option GROUPE.", Op)
                    End If
                    Dim coucheFlux As MyFlux = mCC.mCarte.Flux.Item(Op.Args("GROUPE").GetString())

                    If coucheFlux Is Nothing Then
                        Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString() & " n'est pas une couche de flux.", Op)
                    End If

                    coucheFlux.Back.Interieur.Col1 = Op.Args("COLOR").GetColor(coucheFlux.Back.Interieur.Col1)
                    coucheFlux.Back.Interieur.Col2 = Op.Args("BORDERCOLOR").GetColor(coucheFlux.Back.Interieur.Col2)
                    coucheFlux.Back.Interieur.Opacite = Op.Args("OPACITE").GetInteger(coucheFlux.Back.Interieur.Opacite)
                    ' LARGEURMAX and LARGEURMIN feed the two border widths DWidth1 and DWidth2.
                    coucheFlux.Back.Bord.DWidth1 = Op.Args("LARGEURMAX").GetInteger(coucheFlux.Back.Bord.DWidth1)
                    coucheFlux.Back.Bord.DWidth2 = Op.Args("LARGEURMIN").GetInteger(coucheFlux.Back.Bord.DWidth2)
                    ' TYPELIGNE is matched case-insensitively against the arrow type names.
                    Dim typeligneI As String = Op.Args("TYPELIGNE").GetString(coucheFlux.Fleche.TypeFleche.ToString)
                    [Enum].TryParse(typeligneI, True, coucheFlux.Fleche.TypeFleche)
                    coucheFlux.LineJoin = Op.Args("LINEJOIN").GetLineJoin(coucheFlux.LineJoin)
                    coucheFlux.DashStyle = Op.Args("DASHSTYLE").GetDashStyle(coucheFlux.DashStyle)
                    coucheFlux.StartCap = Op.Args("STARTCAP").GetLineCap(coucheFlux.StartCap)
                    coucheFlux.EndCap = Op.Args("ENDCAP").GetLineCap(coucheFlux.EndCap)
                    coucheFlux.DashCap = Op.Args("DASHCAP").GetDashCap(coucheFlux.DashCap)

                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If

                    ' Borders and interiors are pushed to the flow items after every property is
                    ' set.
                    coucheFlux.ChangeProprietesItemsBordures()
                    coucheFlux.ChangeProprietesItemsInterieur()

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    onInfoLogATTENTION("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option FLUX, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Reprojects the map with the projection whose ID is given. An ID unknown to ProjByID, or
        ''' a missing ID, stops the procedure; other failures are only logged.
        ''' </summary>
        Private Sub GestionSETPROJECTION(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de projection.", Op)
            End If

            If Op.IsInit Then
                Try
                    ' Defaults are value 0 for the angle and length units and value 2 for the
                    ' coordinate type. A value that fails to parse falls back to 0, 0 and 1, so an
                    ' unparsable COORDONNEES gives 1 while an absent one gives 2.
                    Dim unitangle As IProjection.UniteAngle = 0
                    Dim unitCoordonnees As IProjection.TypeCoordonnees
                    Dim unitLongueur As IProjection.UniteLongueur = 0
                    Dim idProj As Integer

                    unitCoordonnees = 2

                    If Op.Args("ID").IsInit Then
                        Try
                            ' The enum names are parsed case-sensitively.
                            unitangle = [Enum].Parse(GetType(IProjection.UniteAngle), Op.Args("ANGLE").GetString(unitangle.ToString))
                        Catch ex As Exception
                            unitangle = 0
                        End Try

                        Try
                            unitLongueur = [Enum].Parse(GetType(IProjection.UniteLongueur), Op.Args("UNITE").GetString(unitLongueur.ToString))
                        Catch ex As Exception
                            unitLongueur = 0
                        End Try

                        Try
                            unitCoordonnees = [Enum].Parse(GetType(IProjection.TypeCoordonnees), Op.Args("COORDONNEES").GetString(unitCoordonnees.ToString))
                        Catch ex As Exception
                            unitCoordonnees = 1
                        End Try

                        idProj = Op.Args("ID").GetInteger(-1)
                        If Parseur.GeoProjections.Declarations.Projections.ProjByID(idProj) IsNot Nothing Then
                            ' NOTRANSFORM clears the flag passed as the sixth argument; without it
                            ' the flag is True.
                            MyProjette.Projection(mCC, idProj, unitLongueur, unitangle, unitCoordonnees, Not Op.Args("NOTRANSFORM").IsInit, False)
                        Else
                            Throw New MyErreurException("L'identifiant de projection " & idProj.ToString & " n'est pas valide.", Op)
                        End If

                    Else
                        Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
                    End If
                Catch ex2 As MyErreurException
                    Throw ex2
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Restyles the map's own zones, not a layer, from the fill and border arguments. It then
        ''' pushes the new interior and borders to its items.
        ''' </summary>
        Private Sub GestionZONES(Op As MyOption)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
            End If
            If Op.IsInit Then
                Try

                    mCC.mCarte.Back = MyBackground.GetFromOption(Op, mCC.mCarte.Back, True)

                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If

                    mCC.mCarte.ChangeProprietesItemsInterieur()
                    mCC.mCarte.ChangeProprietesItemsBordures()

                Catch ex As MyErreurException
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POLYGONES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Resolves the target of an option. The first argument present wins, in the order CARTE,
        ''' POLYGONE, RESEAU, POINT, FLUX, CERCLE, and with none of them the map is used. A layer
        ''' name not found in mListeCouches returns Nothing, which each caller must check.
        ''' </summary>
        Private Function GetCoucheFactory(Op As MyOption) As MyCoucheFactory
            Dim gC As MyCoucheFactory
            If Op.Args("CARTE").IsInit Then
                gC = mCC.mCarte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim couchePolygones As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString())
                If couchePolygones IsNot Nothing Then
                    gC = couchePolygones
                End If
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim coucheReseaux As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString())
                If coucheReseaux IsNot Nothing Then
                    gC = coucheReseaux
                End If
            ElseIf Op.Args("POINT").IsInit Then
                Dim couchePoints As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString())
                If couchePoints IsNot Nothing Then
                    gC = couchePoints
                End If
            ElseIf Op.Args("FLUX").IsInit Then
                Dim coucheFlux As MyFlux = mCC.mCarte.mListeCouches(Op.Args("FLUX").GetString())
                If coucheFlux IsNot Nothing Then
                    gC = coucheFlux
                End If
            ElseIf Op.Args("CERCLE").IsInit Then
                Dim coucheCercle As MyCercles = mCC.mCarte.mListeCouches(Op.Args("CERCLE").GetString())
                If coucheCercle IsNot Nothing Then
                    gC = coucheCercle
                End If
            Else
                gC = mCC.mCarte
            End If
            GetCoucheFactory = gC
        End Function

        ''' <summary>
        ''' Same choice rules as GetCoucheFactory, returning the target as an IEtiquettable for
        ''' label handling; an unknown layer name again gives Nothing.
        ''' </summary>
        Private Function GetIEtiquettable(Op As MyOption) As IEtiquettable
            Dim gS As IEtiquettable
            If Op.Args("CARTE").IsInit Then
                gS = mCC.mCarte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim couchePolygones As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString())
                If couchePolygones IsNot Nothing Then
                    gS = couchePolygones
                End If
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim coucheReseaux As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString())
                If coucheReseaux IsNot Nothing Then
                    gS = coucheReseaux
                End If
            ElseIf Op.Args("POINT").IsInit Then
                Dim couchePoints As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString())
                If couchePoints IsNot Nothing Then
                    gS = couchePoints
                End If
            ElseIf Op.Args("FLUX").IsInit Then
                Dim coucheFlux As MyFlux = mCC.mCarte.mListeCouches(Op.Args("FLUX").GetString())
                If coucheFlux IsNot Nothing Then
                    gS = coucheFlux
                End If
            ElseIf Op.Args("CERCLE").IsInit Then
                Dim coucheCercle As MyCercles = mCC.mCarte.mListeCouches(Op.Args("CERCLE").GetString())
                If coucheCercle IsNot Nothing Then
                    gS = coucheCercle
                End If
            Else
                gS = mCC.mCarte
            End If
            GetIEtiquettable = gS
        End Function

        Protected Sub onCarteProducted(GR As CartesControl)
            RaiseEvent CarteProducted(GR)
        End Sub

        ''' <summary>
        ''' Prefixes "ATTENTION:" and a tab, the same layout the exception messages use, so warnings
        ''' look alike in the log.
        ''' </summary>
        Protected Sub onInfoLogATTENTION(ByVal Info As String)
            RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
        End Sub
        Protected Sub onInfoLogNOTE(ByVal Info As String)
            RaiseEvent InfoLog("NOTE:" & vbTab & Info)
        End Sub
        ''' <summary>
        ''' Raises the line unchanged; callers add their own prefix, or pass "" for a blank line.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' Disposes the map before the control that holds it; a map must be open, since mCC.mCarte
        ''' is used without a null check.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            mCC.mCarte.Dispose()
            mCC.Dispose()
        End Sub

    End Class
End Namespace
