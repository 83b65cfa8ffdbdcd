' Runs a CARTE procedure. Each option of a MyProc is taken in execution order and sent, by the
' prefix of its name, to a handler. The handlers open maps, add layers and flows, join tables, set
' identifier and analysis variables, discretise values, style layers, place titles and labels, set
' projections and export images. Every handler works on the map held by the CartesControl given to
' the constructor, and most refuse to run when no map is open, so FONDDECARTE or OUVRECARTE must
' come earlier in the procedure. Errors stop the run after an optional redraw; warnings are logged
' and the run goes on.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Divers


Namespace Procedures
''' <summary>
''' Holds one CartesControl for its whole life and applies every option of a procedure to that
''' control's current map (mCC.mCarte). Dispose releases that control as well.
''' </summary>
Public Class ClasseProcCARTE : Implements IDisposable
    ''' <summary>
    ''' Error that stops the whole procedure. SetProcOptions catches it, optionally redraws, and
    ''' rethrows it as an InvalidCastException that carries the same message.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Builds a two-line message with both lines starting with "ERREUR:" and a tab. For an
        ''' option named SAUVER and the message "x", the text is the "Option SAUVER. Le traitement
        ''' va être interrompu." line, a newline, then "ERREUR:", a tab and "x".
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine &
                       "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
    ''' <summary>
    ''' Warning. SetProcOptions catches it, writes its message to InfoLog and carries on with the
    ''' next option, so throwing it skips only the rest of the current option.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Same two-line layout as the error form, with the prefix "ATTENTION:" and a first line
        ''' saying that processing continues.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine &
                       "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Receives every log line the procedure produces, including the already prefixed warning and
    ''' error texts and the empty separator lines.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Int16, ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    ''' Raised only through onCarteProducted.
    ''' </summary>
    Public Event CarteProducted(ByVal GR As CartesControl)

    ''' <summary>
    ''' The control whose map (mCarte) every handler reads and changes. mCarte is Nothing until a
    ''' FONDDECARTE or OUVRECARTE option has opened a map.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Procedure being run; it is set by SetProcOptions before any option runs.
    ''' </summary>
    Private mP As MyProc
    Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub
    ''' <summary>
    ''' Forwards an index and a text to listeners of AffichePanel without touching the map.
    ''' </summary>
    Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub
    ''' <summary>
    ''' Entry point. It stores the procedure, logs a start banner, runs each option in execution
    ''' order, redraws the map once at the end unless NOREDRAW was seen, and logs the elapsed time.
    ''' An error ends the run at the failing option, so the options after it are not executed.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        mP = P
        Dim Duree As TimeSpan
        ' Start time, taken before any option runs, so the duration logged at the end covers the
        ' banner, every option and the final redraw.
        Dim t0 As DateTime = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc CARTE, " & t0.ToLongDateString() & " " & t0.ToLongTimeString())
        onInfoLog("")
        ' Execution order is 1-based: positions 1 through GetNbLignesMultipleExecution() are asked
        ' for in turn.
        For i As Integer = 1 To mP.GetNbLignesMultipleExecution()
            Dim Op As MyOption = mP.GetItemByExecutionOrder(i)
            Try
                ExecuteOption(Op)
            Catch ex As MyErreurException
                If Not mCC.mCarte Is Nothing AndAlso IsRedessine Then mCC.mCarte.ReDraw()
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                onInfoLog(ex.Message)
            Catch ex As Exception
                If Not mCC.mCarte Is Nothing AndAlso IsRedessine Then mCC.mCarte.ReDraw()
                Throw New InvalidCastException(ex.Message)
            End Try
        Next
        ' The single normal redraw of the run. Handlers call the SansRedraw variants so that the
        ' drawing happens here once, after all options. NOREDRAW turns it off.
        If Not mCC.mCarte Is Nothing AndAlso IsRedessine Then mCC.mCarte.ReDraw()
        Duree = DateTime.Now.Subtract(t0)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc CARTE, le traitement a pris : " & Fonctions.FormatIntervalTemps(Duree))
        onInfoLog("")


    End Sub
    ''' <summary>
    ''' Routes one option by the start of its upper-case name. StartsWith is used, so any name
    ''' beginning with a known word reaches that word's handler. A name that matches no branch is
    ''' ignored without any message.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        ' An option that did not initialise correctly stops the procedure. This uses the
        ' message-only constructor, so the text has no "ERREUR:" prefix.
        If Not Op.IsInit Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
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
            GestionAJOUTERIMAGE(Op)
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
    ''' Opens a base map from a .msh file. Without a FICHIER argument nothing happens and no message
    ''' is given. A path that does not exist once resolved stops the procedure.
    ''' </summary>
    Private Sub GestionFONDDECARTE(ByVal Op As MyOption)
        Dim CheminMSH As MyArg
        Dim FichierMSH As String
        'On cherche le fichier de Fond de carte
        CheminMSH = Op.Args("FICHIER")
        If CheminMSH.IsInit Then
            ' RenvoiFichier turns the user's argument into a full path using the "msh" extension.
            ' The existence check runs on the resolved path, but the error text shows the argument
            ' as the user typed it.
            FichierMSH = Config.Fonctions.RenvoiFichier(CheminMSH.GetString(""), "msh")
            If Not IO.File.Exists(FichierMSH) Then Throw New MyErreurException("Le fond de carte " & CheminMSH.GetString("") & " n'existe pas.", Op)
            mCC.OuvreMSH(FichierMSH, "", False)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as GestionFONDDECARTE, but it resolves the argument with the "mic" extension
    ''' and opens it through OuvreMIC.
    ''' </summary>
    Private Sub GestionOUVRECARTE(ByVal Op As MyOption)
        Dim CheminMSH As MyArg
        Dim FichierMSH As String
        'On cherche le fichier de Fond de carte
        CheminMSH = Op.Args("FICHIER")
        If CheminMSH.IsInit Then
            FichierMSH = Config.Fonctions.RenvoiFichier(CheminMSH.GetString(""), "mic")
            If Not IO.File.Exists(FichierMSH) Then Throw New MyErreurException("Le fond de carte " & CheminMSH.GetString("") & " n'existe pas.", Op)
            mCC.OuvreMIC(FichierMSH, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Starts True and is set to False by NOREDRAW. Nothing in this class sets it back, so for this
    ''' instance it stays False for every later run. It controls only the redraws in SetProcOptions;
    ''' GestionSAUVER redraws whether or not it is set.
    ''' </summary>
    Private IsRedessine As Boolean = True
    Private Sub GestionNOREDRAW(ByVal Op As MyOption)
        If Op.IsInit Then
            IsRedessine = False
        End If
    End Sub
    ''' <summary>
    ''' Adds a .msh layer to the open map. The resolved path is upper-cased before AjouteMSH
    ''' receives it. A missing FICHIER argument does nothing.
    ''' </summary>
    Private Sub GestionAJOUTERCOUCHEMSH(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de rasters.", Op)
        'On cherche la Couche RASTER
        Dim CheminMSH As MyArg = Op.Args("FICHIER")
        Dim FichierMSH As String
        If CheminMSH.IsInit Then
            FichierMSH = Config.Fonctions.RenvoiFichier(CheminMSH.GetString(""), "msh")
            If Not IO.File.Exists(FichierMSH) Then Throw New MyErreurException("La couche " & CheminMSH.GetString("") & " n'existe pas", Op)
            mCC.AjouteMSH(FichierMSH.ToUpper(), "", False)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing beyond requiring an open map, so on an open map the option has no effect.
    ''' </summary>
    Private Sub GestionAJOUTERRASTERS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas modifier l'arrière plan.", Op)
    End Sub
    ''' <summary>
    ''' Updates the map's background object in place. Each Get...FromOption call receives the
    ''' current value as its default, so properties the option does not mention keep their current
    ''' value. The "CADRE" and "BORD" strings select which group of arguments feeds the frame
    ''' background and the border.
    ''' </summary>
    Private Sub GestionARRIEREPLAN(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de couche.", Op)
        Dim A As MyCadreBackground = mCC.mCarte.mBackGround
        If Op.IsInit Then
            A.mBack = MyBackPathInterieur.GetBackFromOption(Op, A.mBack)
            A.BackCadre = MyBackPathInterieur.GetBackFromOption(Op, "CADRE", A.BackCadre)
            A.mBord = MyBordReseau.GetBordFromOption(Op, "BORD", A.mBord)
            ' Messages gathered while the arguments were read are logged but do not stop the
            ' option.
            If Op.IsMessages() Then onInfoLog(Op.GetMessages())
        End If
    End Sub
    ''' <summary>
    ''' Only checks that a map is open; on an open map this option changes nothing.
    ''' </summary>
    Private Sub GestionAJOUTERIMAGE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter d'image.", Op)
    End Sub
    Private Sub GestionSUPPRIMERIMAGE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer d'image.", Op)
    End Sub

    ''' <summary>
    ''' Checks and resolves the arguments for a flow layer, then hands the building to AjouterFlux.
    ''' FICHIER must name an existing .selrazo table. VARID, VARIDORI and VARIDDEST must name
    ''' columns of that table, and VARVALEUR may name one. The origin and destination are each the
    ''' whole map or a named polygon, network or point layer.
    ''' </summary>
    Private Sub GestionAJOUTERFLUX(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de flux.", Op)
        ' Création de l'élément Flux
        Dim FichierFlux As String
        Dim GroupeDorigine As String
        Dim ParentOri As String
        Dim GroupeDestination As String
        Dim ParentDest As String
        ' This table is used only to read the column list for the checks below; AjouterFlux opens
        ' its own table on the same file.
        Dim TaSELRAZO As New MyTable()
        If Op.Args("FICHIER").IsInit Then
            FichierFlux = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), "selrazo")
            If Not IO.File.Exists(FichierFlux) Then Throw New MyErreurException("Le fichier de flux " & Op.Args("FICHIER").GetString("") & " n'existe pas", Op)
            TaSELRAZO.Fichier = FichierFlux
        Else
            Throw New MyErreurException("L'option AJOUTERFLUX doit avoir l'argument FICHIER renseigné avec un fichier existant.", Op)
        End If
        ' All three arguments are required. And (not AndAlso) evaluates every IsInit, which has no
        ' effect on the result here.
        If Not (Op.Args("VARID").IsInit _
                And Op.Args("VARIDORI").IsInit _
                And Op.Args("VARIDDEST").IsInit) Then Throw New MyErreurException("L'option AJOUTERFLUX doit avoir les arguments VARID VARIDORI et VARIDDEST renseignés" & vbNewLine &
                                                                                  "ERREUR:" & vbTab & "avec des noms de variables de la table " & Op.Args("FICHIER").GetString("") & ".", Op)

        'Carte / Cercle /Polygones/ Reseaux /Points
        'Carte is par défaut à moins que N spécifie l'une ou l'autre
        'On vérifie que les variables existent:
        Dim ID, VarIDOri, VarIDDest, VarValeur As String
        ' The variable list is read once and used for each name check. A missing name stops the
        ' procedure with the argument and the file named in the message.
        Dim V As MyVariables = TaSELRAZO.VariablesAttributs()
        If Not V.VariableExiste(Op.Args("VARID").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARID").GetString("") & " de l'argument VARID n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        Else
            ID = Op.Args("VARID").GetString("")
        End If
        If Not V.VariableExiste(Op.Args("VARIDORI").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARIDORI").GetString("") & " de l'argument VARIDORI n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        Else
            VarIDOri = Op.Args("VARIDORI").GetString("")
        End If
        If Not V.VariableExiste(Op.Args("VARIDDEST").GetString("")) Then
            Throw New MyErreurException("La variable " & Op.Args("VARIDDEST").GetString("") & " de l'argument VARIDDEST n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
        Else
            VarIDDest = Op.Args("VARIDDEST").GetString("")
        End If
        ' VARVALEUR is optional. The empty string tells AjouterFlux that the flow has no value
        ' column.
        If Op.Args("VARVALEUR").IsInit Then
            If Not V.VariableExiste(Op.Args("VARVALEUR").GetString("")) Then
                Throw New MyErreurException("La variable " & Op.Args("VARVALEUR").GetString("") & " de l'argument VARVALEUR n'est pas dans la table " & Op.Args("FICHIER").GetString(""), Op)
            Else
                VarValeur = Op.Args("VARVALEUR").GetString("")
            End If
        Else
            VarValeur = ""
        End If
        ' Only the first argument present among ORI_CARTE, ORI_POLYGONES, ORI_RESEAUX and
        ' ORI_POINTS is used. With none of them the origin is the map with an empty group. The
        ' ParentOri strings must match names of Fonctions.TypeDeParent, because AjouterFlux parses
        ' them into that enum.
        If Op.Args("ORI_CARTE").IsInit Then
            GroupeDorigine = "" 'par défaut
            ParentOri = "Carte"
        ElseIf Op.Args("ORI_POLYGONES").IsInit Then
            Dim PO As MyPolygones = mCC.mCarte.mPolygones(Op.Args("ORI_POLYGONES").GetString(""))
            If Not PO Is Nothing Then
                GroupeDorigine = Op.Args("ORI_POLYGONES").GetString("")
                ParentOri = "Polygone"
            Else
                Throw New MyErreurException("La couche de polygônes " & Op.Args("ORI_POLYGONES").GetString("") & " n'existe pas.", Op)
            End If
        ElseIf Op.Args("ORI_RESEAUX").IsInit Then
            Dim PO As MyReseaux = mCC.mCarte.mReseaux(Op.Args("ORI_RESEAUX").GetString(""))
            If Not PO Is Nothing Then
                GroupeDorigine = Op.Args("ORI_RESEAUX").GetString("")
                ParentOri = "Reseau"
            Else
                Throw New MyErreurException("La couche de réseaux " & Op.Args("ORI_RESEAUX").GetString("") & " n'existe pas.", Op)
            End If
        ElseIf Op.Args("ORI_POINTS").IsInit Then
            Dim PO As MyVilles = mCC.mCarte.mVilles(Op.Args("ORI_POINTS").GetString(""))
            If Not PO Is Nothing Then
                GroupeDorigine = Op.Args("ORI_POINTS").GetString("")
                ParentOri = "Point"
            Else
                Throw New MyErreurException("La couche de points " & Op.Args("ORI_POINTS").GetString("") & " n'existe pas.", Op)
            End If
        Else
            GroupeDorigine = "" 'par défaut
            ParentOri = "Carte"
        End If
        ' Same rule for the destination: the first of DEST_CARTE, DEST_POLYGONES, DEST_RESEAUX or
        ' DEST_POINTS, with the map as default. A named layer that does not exist stops the
        ' procedure.
        If Op.Args("DEST_CARTE").IsInit Then
            GroupeDestination = "" 'par défaut
            ParentDest = "Carte"
        ElseIf Op.Args("DEST_POLYGONES").IsInit Then
            Dim PO As MyPolygones = mCC.mCarte.mPolygones(Op.Args("DEST_POLYGONES").GetString(""))
            If Not PO Is Nothing Then
                GroupeDestination = Op.Args("DEST_POLYGONES").GetString("")
                ParentDest = "Polygone"
            Else
                Throw New MyErreurException("La couche de polygônes " & Op.Args("DEST_POLYGONES").GetString("") & " n'existe pas.", Op)
            End If
        ElseIf Op.Args("DEST_RESEAUX").IsInit Then
            Dim PO As MyReseaux = mCC.mCarte.mReseaux(Op.Args("DEST_RESEAUX").GetString(""))
            If Not PO Is Nothing Then
                GroupeDestination = Op.Args("DEST_RESEAUX").GetString("")
                ParentDest = "Reseau"
            Else
                Throw New MyErreurException("La couche de réseaux " & Op.Args("DEST_RESEAUX").GetString("") & " n'existe pas.", Op)
            End If
        ElseIf Op.Args("DEST_POINTS").IsInit Then
            Dim PO As MyVilles = mCC.mCarte.mVilles(Op.Args("DEST_POINTS").GetString(""))
            If Not PO Is Nothing Then
                GroupeDestination = Op.Args("DEST_POINTS").GetString("")
                ParentDest = "Point"
            Else
                Throw New MyErreurException("La couche de points " & Op.Args("DEST_POINTS").GetString("") & " n'existe pas.", Op)
            End If
        Else
            GroupeDestination = "" 'par défaut
            ParentDest = "Carte"
        End If
        AjouterFlux(FichierFlux, ID, VarIDOri, VarIDDest, VarValeur, GroupeDorigine, ParentOri, GroupeDestination, ParentDest)
    End Sub
    ''' <summary>
    ''' Builds a MyFlux with one MyFlu per table row and registers it in mCarte.mFlux under a key
    ''' that is not yet in use. It then attaches the map, a table on the same file, the imported
    ''' variables and the column indexes for the identifier, origin, destination and optional value.
    ''' </summary>
    Private Sub AjouterFlux(ByVal Fichier As String, ByVal ID As String, ByVal IDOri As String, ByVal IDDest As String, ByVal Valeur As String,
                         ByVal GROri As String, ByVal ParentOri As String, ByVal GRDest As String, ByVal ParentDest As String)
        Dim MonNomFlux As String

        Dim NbPoly As Integer
        Dim TabVals() As String

        Dim fi As New IO.FileInfo(Fichier)
        ' The layer name is the file name up to its last dot, so "migr.selrazo" gives "migr".
        MonNomFlux = fi.Name.Substring(0, fi.Name.LastIndexOf("."))

        ' Finds a free key: the file name first, then the name with 0, 1, 2… appended. With "migr"
        ' and "migr0" already taken, the loop tries "migr0" and then stops at "migr1".
        Dim ClePourAjoutDansFlux As String = MonNomFlux
        Dim IdFld As Integer
        Dim DestFld As Integer
        Dim OriFld As Integer
        Dim ValFld As Integer
        Dim MonCompteur As Integer = 0
        While mCC.mCarte.mFlux.CleExiste(ClePourAjoutDansFlux)
            ClePourAjoutDansFlux = MonNomFlux & MonCompteur.ToString
            MonCompteur += 1
        End While
        Dim MonFlux As New MyFlux
        ' The layer is registered before it is filled, so it is already in the map's flow
        ' collection while the rows are read.
        mCC.mCarte.mFlux.Add(ClePourAjoutDansFlux, MonFlux)

        'Ouverture des membres du clusters NO BIND
        Dim TaSELRAZO As New MyTable
        TaSELRAZO.Fichier = Fichier
        Dim mVars As MyVariables = TaSELRAZO.VariablesAttributs
        ' Column positions are read here once. IndiceVariable receives the names exactly as
        ' GestionAJOUTERFLUX checked them.
        IdFld = mVars.IndiceVariable(ID)
        OriFld = mVars.IndiceVariable(IDOri)
        DestFld = mVars.IndiceVariable(IDDest)
        ' -1 marks "no value column". SetValeurIndex is called only when a VARVALEUR name was
        ' given.
        ValFld = -1
        If Valeur <> "" Then
            ValFld = mVars.IndiceVariable(Valeur)
        End If

        ' Rows are read with 1-based positions 1 to N. Each row yields a flow item that keeps its
        ' identifier and its row position, and starts undrawn.
        For NbPoly = 1 To TaSELRAZO.N
            TabVals = TaSELRAZO.RecupLigneTexte(NbPoly)
            ' The ID parameter is reused to hold each row's identifier. Its column name is no
            ' longer needed once IdFld is known.
            ID = TabVals(IdFld)

            Dim F2 As New MyFlu
            F2.ID = ID
            F2.IndexPostionDansFichier = NbPoly
            F2.IsDessine = False
            MonFlux.Add(F2)
        Next
        ' The flow gets its own new MyTable on the same file rather than the local one, which is
        ' closed at the end of this method.
        MonFlux.SetParentCarte(mCC.mCarte)
        MonFlux.TaSELRAZO = New MyTable
        MonFlux.TaSELRAZO.Fichier = TaSELRAZO.Fichier
        MonFlux.Vars = New Base.Variables.MyVariables
        MonFlux.Vars.AddImport(MonFlux.TaSELRAZO.VariablesAttributs)
        MonFlux.SetIDIndex(IdFld)
        ' Enum.Parse is called with ignoreCase True, so "Polygone", "Reseau", "Point" or "Carte"
        ' map to TypeDeParent members whatever their case.
        MonFlux.SetIDOriIndex(OriFld, [Enum].Parse(GetType(Fonctions.TypeDeParent), ParentOri, True), GROri)
        MonFlux.SetIDDestIndex(DestFld, [Enum].Parse(GetType(Fonctions.TypeDeParent), ParentDest, True), GRDest)
        If ValFld > -1 Then MonFlux.SetValeurIndex(ValFld)
        TaSELRAZO.CloseTable()
    End Sub
    ''' <summary>
    ''' Removes the layer named by the first of POLYGONE, RESEAU, POINT or FLUX that is present. A
    ''' name that matches no layer only raises a warning, so the procedure continues. With none of
    ''' these arguments nothing happens.
    ''' </summary>
    Private Sub GestionSUPPRIMERCOUCHE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        If Op.IsInit Then
            ' On récupère la couche
            If Op.Args("POLYGONE").IsInit Then
                Dim C As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
                If Not C Is Nothing Then
                    mCC.mCarte.mPolygones.Remove(Op.Args("POLYGONE").GetString(""))
                Else
                    Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString("") & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim C As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
                If Not C Is Nothing Then
                    ' Network, point and flow layers are removed only when they hold an attribute
                    ' table; otherwise nothing happens and no message is given. Polygon layers are
                    ' removed without this check.
                    If Not C.TaSELRAZO Is Nothing Then
                        mCC.mCarte.mReseaux.Remove(Op.Args("RESEAU").GetString(""))
                    End If
                Else
                    Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString("") & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("POINT").IsInit Then
                Dim C As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
                If Not C Is Nothing Then
                    If Not C.TaSELRAZO Is Nothing Then
                        mCC.mCarte.mVilles.Remove(Op.Args("POINT").GetString(""))
                    End If
                Else
                    Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString("") & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("FLUX").IsInit Then
                Dim C As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString(""))
                If Not C Is Nothing Then
                    If Not C.TaSELRAZO Is Nothing Then
                        mCC.mCarte.mFlux.Remove(Op.Args("FLUX").GetString(""))
                    End If
                Else
                    Throw New MyAttentionException("La couche de flux " & Op.Args("FLUX").GetString("") & " n'existe pas.", Op)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected layer in the control's panel by its parent type and layer name. If the
    ''' selection names a layer that does not exist, GetIAttributable returns Nothing and the option
    ''' does nothing.
    ''' </summary>
    Private Sub GestionACTIVERCOUCHE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        Dim A As IAttributable = GetIAttributable(Op)
        If Not A Is Nothing Then
            mCC.SetPanelObjet(A.TypeParent, A.NomCouche)
        End If
    End Sub
    ''' <summary>
    ''' Makes VAR the identifier variable of the selected layer, but only when the column exists
    ''' (compared in upper case) and MyFichier.IsIDVar accepts it; otherwise the procedure stops. A
    ''' layer without an attribute table is left unchanged.
    ''' </summary>
    Private Sub GestionSETID(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'identifiant.", Op)
        If Op.IsInit Then
            Try
                Dim A As IAttributable
                Dim NomVar As String
                'Récupération de l'argument var
                If Op.Args("VAR").IsInit Then
                    NomVar = Op.Args("VAR").GetString("")
                Else
                    Throw New MyErreurException("L'option SETID requiert la définition d'une variable avec l'argument VAR.", Op)
                End If
                ' When the selection names a layer that does not exist, A is Nothing and reading
                ' A.TableSELRAZO throws. That exception ends up in the last Catch clause below.
                A = GetIAttributable(Op)
                If Not A.TableSELRAZO Is Nothing Then
                    Dim mVar As MyVariables = A.TableSELRAZO.VariablesAttributs
                    If mVar.VariableExiste(NomVar.ToUpper) Then
                        If MyFichier.IsIDVar(A.TableSELRAZO.Fichier, mVar.IndiceVariable(NomVar.ToUpper)) Then
                            A.SetIDVar(NomVar)
                        Else
                            Throw New MyErreurException("La variable " & NomVar & " ne peut pas être définie comme identifiant car elle possède des doublons", Op)
                        End If
                    Else
                        Throw New MyErreurException("La variable " & NomVar & " n'existe pas dans la table " & A.TableSELRAZO.Fichier, Op)
                    End If
                End If
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                Throw New InvalidCastException("ERREUR:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETID, " & vbNewLine &
                                               ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Checks the table to join. The file must exist once resolved with the "selrazo" extension,
    ''' VARID is required, and its upper-cased name must be a column whose values IsIDVar accepts.
    ''' The control's panel is switched to the map before the join is done in OuvreValeurs.
    ''' </summary>
    Private Sub GestionJOINTUREFICHIER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas joindre de fichier.", Op)
        Dim Fichier As MyArg = Op.Args("FICHIER")
        Dim FichierSELRAZO, ID As String
        If Fichier.IsInit Then
            FichierSELRAZO = Config.Fonctions.RenvoiFichier(Fichier.GetString(""), "selrazo")
            If Not IO.File.Exists(FichierSELRAZO) Then Throw New MyErreurException("La table Cynorel " & Fichier.GetString("") & " n'existe pas", Op)
        End If
        If Op.Args("VARID").IsInit Then
            ID = Op.Args("VARID").GetString("")
        Else
            Throw New MyErreurException("Vous devez définir une clé de jointure (VARID) pour la table " & Fichier.GetString(""), Op)
        End If
        Dim TAMIG As New MyTable
        TAMIG.Fichier = FichierSELRAZO
        ' Column names are compared in upper case, so VARID is upper-cased here and again when it
        ' is passed to OuvreValeurs.
        If Not TAMIG.VariablesAttributs.VariableExiste(ID.ToUpper) Then Throw New MyErreurException("La variable " & ID & " n'appartient pas à la table " & Fichier.GetString(""), Op)
        If MyFichier.IsIDVar(FichierSELRAZO, TAMIG.VariablesAttributs.IndiceVariable(ID.ToUpper)) Then
            mCC.SetPanelObjet(Fonctions.TypeDeParent.Carte, "")
            OuvreValeurs(Op, FichierSELRAZO, ID.ToUpper)
        Else
            Throw New MyErreurException("La table " & Fichier.GetString("") & " possède des doublons pour la variable " & ID, Op)
        End If
    End Sub
    ''' <summary>
    ''' Joins the table file onto the selected layer. The layer's key column name is read first,
    ''' then its table is closed and MyFichier.JointureGaucheID runs between SetHandle and
    ''' RemoveHandle on the control. After that the layer's variable list is rebuilt from its table
    ''' and the data panel and bindings are refreshed.
    ''' </summary>
    Private Sub OuvreValeurs(ByVal Op As MyOption, ByVal Table As String, ByVal ID As String)
        ' Récupération du cadre vers lequel joindre le fichier
        Dim A As IAttributable
        A = GetIAttributable(Op)
        ' The target must already have a key column (IDIndex 0 or more) and an attribute table; a
        ' map that has never been saved has no table.
        If A.IDIndex < 0 Then Throw New MyErreurException("Aucune clé n'est définie", Op)
        If A.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table .selrazo n'est associée au fond de carte." & vbNewLine &
                                                                   "ERREUR:" & vbTab & "Vous devez enregistrer le fond de carte et le réouvrir", Op)
        ' Récupération des noms de variables ID dans le cadre pour la jonction
        Dim NomIDAttributaire As String = A.TableSELRAZO.mVariables(A.IDIndex).Nom
        ' Retour du fichier de l'objet attributaire
        A.TableSELRAZO.CloseTable()
        ' Ajout du fichier ValeurGR.Fichier sur le fichier tablegr.fichier
        Dim TaSELRAZO2 As New MyTable
        TaSELRAZO2.Fichier = Table

        MyFichier.SetHandle(mCC)
        MyFichier.JointureGaucheID(A, TaSELRAZO2, NomIDAttributaire, ID, True)
        MyFichier.RemoveHandle(mCC)
        A.TableSELRAZO.Fichier = A.TableSELRAZO.Fichier
        ' The variable collection is emptied and refilled from the table's current attribute
        ' variables, so columns brought by the join show up in A.Variables.
        A.Variables.Dispose()
        A.Variables.AddImport(A.TableSELRAZO.VariablesAttributs)
        ' Récupération du groupe de couches de l'attributaire
        mCC.mPanelDC.ListeGroupe.Text = A.TypeParent.ToString
        If A.TypeParent <> Fonctions.TypeDeParent.Carte Then
            mCC.mPanelDC.NomGroupe.Text = A.NomCouche
        End If
        mCC.onAfficheDonnees(mCC, A.TableSELRAZO.Fichier)
        mCC.DataBind(True)
        mCC.DCBind()
    End Sub
    ''' <summary>
    ''' Applies a named colour scheme to the selected layer's classes. An unknown scheme name falls
    ''' back to "DEFAUT" with a warning. INVERSE is a presence flag passed as the third argument. A
    ''' layer whose Intervals is Nothing is left unchanged without any message.
    ''' </summary>
    Private Sub GestionSCHEMACOULEURS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        Dim A As IAttributable = GetIAttributable(Op)
        If A Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        If Not A.Intervals Is Nothing Then
            If Op.Args("SCHEMA").IsInit Then
                Dim NomSchema As String = Op.Args("SCHEMA").GetString("")
                If Not MySchemaCouleurs.NomExist(NomSchema) Then
                    onInfoLogATTENTION("Le schéma de couleur " & NomSchema & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    NomSchema = "DEFAUT"
                End If
                ' The cast to IDiscretisable throws an InvalidCastException if the layer does not
                ' implement it, and SetProcOptions then stops the run.
                CType(A, IDiscretisable).OuvreSchemaCouleur( _
                NomSchema, False, _
               Op.Args("INVERSE").IsInit _
               )
            Else
                Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the analysis variable of the selected layer. A missing VAR or an unknown column is only
    ''' a warning. A missing layer or table stops the procedure. The name is upper-cased both for
    ''' the lookup and for SetValeurVar.
    ''' </summary>
    Private Sub GestionSETVARANALYSE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
        Dim A As IAttributable
        Dim NomVar As String
        'Récupération de l'argument var
        If Op.Args("VAR").IsInit Then
            NomVar = Op.Args("VAR").GetString("")
        Else
            Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
        End If
        A = GetIAttributable(Op)
        If A Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        If A.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        Dim V As MyVariable = A.TableSELRAZO.VariablesAttributs.Variable(NomVar.ToUpper)
        If Not V Is Nothing Then
            A.SetValeurVar(NomVar.ToUpper, False, False)
        Else
            Throw New MyAttentionException("La variable " & NomVar & " n'existe pas dans la table " & A.TableSELRAZO.Fichier, Op)
        End If
    End Sub

    ''' <summary>
    ''' Builds classes on the selected layer without redrawing. The first present of Q7, Q6, Q5 or
    ''' Q4 picks a fixed profile. PERSO needs PERCENTILES (class bounds given as percentiles) or
    ''' VALEURS (bounds given as values, turned into percentiles). With no analysis argument the
    ''' option is only a warning.
    ''' </summary>
    Private Sub GestionANALYSE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
        Dim A As IAttributable
        Dim P As MyIntervals.ProfilIntervalle
        A = GetIAttributable(Op)
        If A Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        If A.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        P = MyIntervals.ProfilIntervalle.Q6
        If Op.Args("Q7").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q7
            CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q6").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q6
            CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q5").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q5
            CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q4").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q4
            CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("PERSO").IsInit Then
            If Op.Args("PERCENTILES").IsInit Then
                ' The list is split on commas, so decimals must use dots. Each dot is then turned
                ' into a comma before CDbl, which reads numbers with the current culture. Under a
                ' comma-decimal culture "0.05,0.2,0.4" gives 0.05, 0.2 and 0.4. A non-numeric
                ' entry stops the procedure.
                Dim S As String = Op.Args("PERCENTILES").GetString("0.05,0.2,0.4,0.6,0.8,1.01")
                Dim Valeurs() As String = S.Split(New Char() {","c})
                ' PCT has one slot per entry: VB array bounds are upper indexes, so Valeurs.Length
                ' - 1 gives exactly Valeurs.Length elements.
                Dim PCT(Valeurs.Length - 1) As Double
                For i As Integer = 0 To Valeurs.Length - 1
                    Try
                        PCT(i) = CDbl(Valeurs(i).Replace(".", ","))
                    Catch ex As Exception
                        Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                    End Try
                Next
                CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(PCT)
            ElseIf Op.Args("VALEURS").IsInit Then
                ' Value bounds are turned into percentile positions within the layer's own values
                ' using Stats.GetQuartileFromValue. Both arrays are stored on a
                ' MyIntervallesQuartiles and read back through its getters for the class creation.
                ' With VALEURS "0,2.5,10", Bvaleur is 0, 2.5, 10, and each Bpct is where that
                ' value sits in VSource.
                Dim MonQuartiles As New MyIntervallesQuartiles
                Dim VSource() As Double = CType(A, IDiscretisable).GetVecteurValeur()
                MonQuartiles.SetValues(VSource)
                Dim S As String = Op.Args("VALEURS").GetString("0,5,25,75,90,100")
                Dim Valeurs() As String = S.Split(New Char() {","c})
                Dim Bvaleur(Valeurs.Length - 1), Bpct(Valeurs.Length - 1) As Double
                For i As Integer = 0 To Valeurs.Length - 1
                    Try
                        Bvaleur(i) = CDbl(Valeurs(i).Replace(".", ","))
                        Bpct(i) = Stats.GetQuartileFromValue(VSource, Bvaleur(i))
                    Catch ex As Exception
                        Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                    End Try
                Next
                MonQuartiles.SetBornesPCT(Bpct)
                MonQuartiles.SetBornesValeur(Bvaleur)
                CType(A, IDiscretisable).CreeClasseQuartilesSansRedraw(MonQuartiles.GetBornesPCT(), MonQuartiles.GetBornesValeurs())
            Else
                Throw New MyAttentionException("Avec l'argument PERSO, vous devez spécifier des percentiles", Op)
            End If
        Else
            Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the map and exports it once per format flag given. FICHIER is "library.name": the
    ''' text before the first dot is resolved to a folder through mLibs.Chemin. With no dot, or a
    ''' dot in first position, the library is WORK and the whole text is the name.
    ''' </summary>
    Private Sub GestionSAUVER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de sauvegarde.", Op)
        If Op.IsInit Then
            ' This redraw runs whether or not NOREDRAW was given, so the exported image reflects
            ' every option run so far.
            mCC.mCarte.ReDraw()
            Dim NomFichierCar As String = Op.Args("FICHIER").GetString("")
            Dim Prefixe As String = ""
            Dim Nomfc As String = ""
            ' With "RESULTS.carte1" the prefix is RESULTS and the name carte1. With "carte1" the
            ' prefix is WORK and the name carte1.
            If NomFichierCar.IndexOf(".") > 0 Then
                Prefixe = NomFichierCar.Substring(0, NomFichierCar.IndexOf("."))
                Nomfc = NomFichierCar.Substring(NomFichierCar.IndexOf(".") + 1)
            Else
                Prefixe = "WORK"
                Nomfc = NomFichierCar
            End If

            ' Each flag that is present adds an extension in a fixed order: BMP, JPG, GIF, TIFF,
            ' PNG, WMF, EMF, SVG, MIC. With PNG and SVG given, two files are written: carte1.PNG
            ' and then carte1.SVG.
            Dim mFormats As New ArrayList
            Dim mInfos As New ArrayList
            If Op.Args("BMP").IsInit Then
                mInfos.Add(".BMP")
                mFormats.Add(Drawing.Imaging.ImageFormat.Bmp)
            End If
            If Op.Args("JPG").IsInit Then
                mInfos.Add(".JPG")
                mFormats.Add(Drawing.Imaging.ImageFormat.Jpeg)
            End If
            If Op.Args("GIF").IsInit Then
                mInfos.Add(".GIF")
                mFormats.Add(Drawing.Imaging.ImageFormat.Gif)
            End If
            If Op.Args("TIFF").IsInit Then
                mInfos.Add(".TIFF")
                mFormats.Add(Drawing.Imaging.ImageFormat.Tiff)
            End If
            If Op.Args("PNG").IsInit Then
                mInfos.Add(".PNG")
                mFormats.Add(Drawing.Imaging.ImageFormat.Png)
            End If
            If Op.Args("WMF").IsInit Then
                mInfos.Add(".WMF")
                mFormats.Add(Nothing)
            End If
            If Op.Args("EMF").IsInit Then
                mInfos.Add(".EMF")
                mFormats.Add(Nothing)
            End If
            If Op.Args("SVG").IsInit Then
                mInfos.Add(".SVG")
                mFormats.Add(Nothing)
            End If
            If Op.Args("MIC").IsInit Then
                mInfos.Add(".MIC")
                mFormats.Add(Nothing)
            End If
            For i As Integer = 0 To mInfos.Count - 1
                Dim Ext As String = mInfos(i)
                Dim RepTarget As String = Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Prefixe) & "\"
                Dim MonFicOut As String = RepTarget & Nomfc & Ext
                ' Exporter receives only the full path and the map, so the extension in the path
                ' is the only format information it is given. A failed export is logged as a
                ' warning and the loop goes on with the next format.
                If ExportImage.Exporter(MonFicOut, mCC.mCarte) Then
                    onInfoLogNOTE("Exportation vers " & Prefixe & "." & Nomfc & Ext)
                Else
                    onInfoLogATTENTION("Echec de l'exportation vers " & Prefixe & "." & Nomfc & Ext)
                End If
            Next
        End If
        ' The empty separator line is logged even when the option is not initialised.
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Sets the rectangle the map is drawn into. Each of LEFT, TOP, WIDTH and HEIGHT defaults to
    ''' the current frame, so LEFT=50 alone moves the frame to x 50 and keeps its top and size.
    ''' ISADJUST then calls AjusterRapportSansRedraw.
    ''' </summary>
    Private Sub GestionPOSITIONCARTE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas positionner les éléments.", Op)
        If Op.IsInit Then
            Dim L, T, W, H As Integer
            L = Op.Args("LEFT").GetInteger(mCC.mCarte.mCadreDessin.X)
            T = Op.Args("TOP").GetInteger(mCC.mCarte.mCadreDessin.Y)
            W = Op.Args("WIDTH").GetInteger(mCC.mCarte.mCadreDessin.Width)
            H = Op.Args("HEIGHT").GetInteger(mCC.mCarte.mCadreDessin.Height)
            If Op.IsMessages() Then onInfoLog(Op.GetMessages())
            mCC.mCarte.SetCadreDessin(New Drawing.Rectangle(L, T, W, H))
            If Op.Args("ISADJUST").IsInit Then
                mCC.mCarte.AjusterRapportSansRedraw()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the frame size. WIDTH and HEIGHT each default to the current mWidth and mHeight, so
    ''' giving only one changes only that side.
    ''' </summary>
    Private Sub GestionTAILLECADRE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir la taille du cadre.", Op)
        If Op.IsInit Then
            Dim W, H As Integer
            W = Op.Args("WIDTH").GetInteger(mCC.mCarte.mWidth)
            H = Op.Args("HEIGHT").GetInteger(mCC.mCarte.mHeight)
            If Op.IsMessages() Then onInfoLog(Op.GetMessages())
            mCC.mCarte.SetTailleCadreSansRedraw(W, H)
        End If
    End Sub
    ''' <summary>
    ''' Attaches a label set to the selected layer and reads its text style from the option. With
    ''' ID, the set stored under that key is reused, or a new one is created and stored under it. If
    ''' the reused set belongs to another layer, a new set with a free identifier is made instead.
    ''' </summary>
    Private Sub GestionSETETIQUETTES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'étiquettes.", Op)
        If Op.IsInit Then
            Try
                Dim E As Couches.IEtiquettes
                Dim G As Base.Divers.IEtiquettable
                G = GetIEtiquettable(Op)
                If G Is Nothing Then Throw New MyErreurException("Aucune couche n'est définie pour y associer des étiquettes.", Op)
                If Op.Args("ID").IsInit Then
                    If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString("")) Then
                        E = mCC.mCarte.mEtiquettes(Op.Args("ID").GetString(""))
                    Else
                        E = MyEtiquettes.GetNewEtiquettes(G)
                        E.ID = Op.Args("ID").Texte
                        mCC.mCarte.mEtiquettes.Add(Op.Args("ID").GetString(""), E)
                    End If
                End If
                ' Without ID, E is still Nothing here, so a new set is created under GetFreeID().
                If E Is Nothing Then
                    'Recherche de l'idecurrente
                    E = MyEtiquettes.GetNewEtiquettes(G)
                    E.ID = mCC.mCarte.mEtiquettes.GetFreeID()
                    mCC.mCarte.mEtiquettes.Add(E.ID, E)
                Else
                    If Not E.ParentObjet Is G Then
                        E = MyEtiquettes.GetNewEtiquettes(G)
                        E.ID = mCC.mCarte.mEtiquettes.GetFreeID()
                        mCC.mCarte.mEtiquettes.Add(E.ID, E)
                    End If
                End If
                ' GetTexteFromOption receives the current text settings as its default, so
                ' arguments left out keep their previous values.
                E.T = MyTexte.GetTexteFromOption(Op, E.T)
                mCC.mCarte.mEtiquettes.Add(mCC.mCarte.mEtiquettes.GetFreeID(), E)
            Catch ex As MyErreurException
                Throw ex
            Catch ex As Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETETIQUETTES, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sets a statistics report on the map or on the layer named by CARTE, POLYGONE, RESEAU, POINT
    ''' or FLUX, with the map as default. CERCLE is not among these selectors. The layer must have
    ''' an attribute table. The report is centred at CENTREX, CENTREY, which default to 150 and 100.
    ''' </summary>
    Private Sub GestionRAPPORTSTAT(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de rapport statistique.", Op)
        If Op.IsInit Then
            Try
                'Gestion de l'objet (carte/polygones/reseaux/points)
                Dim A As Base.Divers.IRapportable
                If Op.Args("CARTE").IsInit Then
                    A = mCC.mCarte
                ElseIf Op.Args("POLYGONE").IsInit Then
                    Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
                    If Not P Is Nothing Then
                        A = P
                    End If
                ElseIf Op.Args("RESEAU").IsInit Then
                    Dim P As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
                    If Not P Is Nothing Then
                        A = P
                    End If

                ElseIf Op.Args("POINT").IsInit Then
                    Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
                    If Not P Is Nothing Then
                        A = P
                    End If

                ElseIf Op.Args("FLUX").IsInit Then
                    Dim P As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString(""))
                    If Not P Is Nothing Then
                        A = P
                    End If
                Else
                    A = mCC.mCarte
                End If
                If A Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
                If A.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
                Dim M As New ArrayList
                'Gestion du champ ID
                Dim V As MyVariable
                ' When ID is given, no variable or statistic is read: V stays Nothing and M stays
                ' empty, and only the ID reaches SetRapportStatistique.
                If Op.Args("ID").IsInit Then
                Else
                    If Op.Args("VAR").IsInit Then
                        V = A.TableSELRAZO.VariablesAttributs.Variable(Op.Args("VAR").GetString(""))
                        If V Is Nothing Then Throw New MyErreurException("La variable " & Op.Args("VAR").GetString("") & " n'appartient pas à la table d'attributs.", Op)
                    Else
                        Throw New MyErreurException("Aucune variable n'est définie pour afficher le rapport statistique.", Op)
                    End If
                    ' Each statistic is a colon-separated text: label, key, then 0 or 1. N is the
                    ' only entry with 0. Entries are added in the fixed order of these tests,
                    ' whatever order the arguments were written in.
                    If Op.Args("SOMME").IsInit Then M.Add("Somme:somme:1")
                    If Op.Args("N").IsInit Then M.Add("N:n:0")
                    If Op.Args("MIN").IsInit Then M.Add("Minimum:min:1")
                    If Op.Args("MAX").IsInit Then M.Add("Maximum:max:1")
                    If Op.Args("MOYENNE").IsInit Then M.Add("Moyenne:moyenne:1")
                    If Op.Args("STD").IsInit Then M.Add("Ecart-type:std:1")
                    If Op.Args("VARIANCE").IsInit Then M.Add("Variance:variance:1")
                End If

                'Gestion des options generales
                Dim XC, YC As Integer
                XC = Op.Args("CENTREX").GetInteger(150)
                YC = Op.Args("CENTREY").GetInteger(100)
                A.SetRapportStatistique(Op.Args("ID").GetString(""), V, M, XC, YC, False)
            Catch ex As MyErreurException
                Throw ex
            Catch ex As Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option RAPPORTSTAT, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Manages the map's title list. When FICHIER names an existing XML file, a title is loaded
    ''' from it and either added (AJOUTER) or has its properties copied onto the title at TITREID.
    ''' Otherwise TITREID edits or, with SUPPRIMER, removes a title, and AJOUTER creates one whose
    ''' text comes from TEXTENOM, FICHIERTXT or TEXTE. Every failure is only a warning.
    ''' </summary>
    Private Sub GestionTITRE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)
        If Op.IsInit Then
            Try
                'Lecture du fichier XML
                Dim FichierTitre As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), "xml")
                Dim FichierTexte As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIERTXT").GetString(""))
                ' -1 means no title is targeted. The index tests below accept only 0 to
                ' mTitre2.Count - 1.
                Dim TitreID As Integer = Op.Args("TITREID").GetInteger(-1)
                Dim P As New Drawing.Point(Op.Args("POSITIONX").GetInteger(0), Op.Args("POSITIONY").GetInteger(0))
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                'Si l'option CLEAR est spécifiée, on purge la collection de titres carte
                If Op.Args("CLEAR").IsInit Then mCC.mCarte.mTitre2.Clear()
                If IO.File.Exists(FichierTitre) Then
                    'On ouvre un titre2 à partir du fichier XML et on l'ajoute à partir du fichier XML 
                    Dim T2 As New Couches.Titres.MyTitre2
                    T2.SetOpenXML(FichierTitre)
                    'C est un fichier de titre
                    If Op.Args("AJOUTER").IsInit Then
                        mCC.mCarte.mTitre2.Add(T2)
                    Else
                        ' When the index is out of range, the loaded title is thrown away and
                        ' nothing else happens.
                        If TitreID > -1 And TitreID < mCC.mCarte.mTitre2.Count Then
                            Dim T0 As Couches.Titres.MyTitre2 = mCC.mCarte.mTitre2(TitreID)
                            T0.GetProprietesFrom(T2)
                        End If
                    End If
                Else
                    Dim T2 As Couches.Titres.MyTitre2
                    Dim Nouveau As Boolean
                    If TitreID > -1 And TitreID < mCC.mCarte.mTitre2.Count Then
                        If Op.Args("SUPPRIMER").IsInit Then
                            mCC.mCarte.mTitre2.Remove(TitreID)
                            ' Return leaves the method right after the removal, so a title being
                            ' deleted is not also given a text or saved.
                            Return
                        Else
                            T2 = mCC.mCarte.mTitre2(TitreID)
                            Nouveau = False
                            If T2 Is Nothing Then
                                T2 = New Couches.Titres.MyTitre2
                                Nouveau = True
                                onInfoLogATTENTION("Le titre " & TitreID.ToString & " n'existe pas, un nouveau titre va donc être créé.")
                            End If
                        End If
                    ElseIf Op.Args("AJOUTER").IsInit Then
                        T2 = New Couches.Titres.MyTitre2
                        Nouveau = True
                    ElseIf Op.Args("SAVEAS").IsInit Then
                        'Rien à faire
                    Else
                        onInfoLogATTENTION("Vous devez spécifier un des arguments SUPPRIMER, AJOUTER ou TITREID à l'option TITRE.")
                    End If

                    If Op.Args("TEXTENOM").IsInit Then
                        If MyTexte.NomExist(Op.Args("TEXTENOM").GetString("")) Then
                            T2.mT = MyTexte.Open(Op.Args("TEXTENOM").GetString(""))
                        Else
                            onInfoLogATTENTION("Le texte prédéfini " & Op.Args("TEXTENOM").GetString("") & " n'existe pas.")
                        End If
                    End If
                    If IO.File.Exists(FichierTexte) Then
                        Dim STF As IO.Stream = New IO.FileStream(FichierTexte, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                        Dim STR As New IO.StreamReader(STF, System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))
                        Dim MaCaption As String
                        ' Files of 32000 bytes or more are not read; the caption becomes "Fichier
                        ' trop long" instead. The text file takes priority over TEXTE.
                        If STF.Length < 32000 Then
                            MaCaption = STR.ReadToEnd
                        Else
                            MaCaption = "Fichier trop long"
                        End If
                        T2.mT.MacroTexte = MaCaption
                        T2.mT.Texte = MaCaption
                    ElseIf Op.Args("TEXTE").IsInit Then
                        T2.mT.MacroTexte = Op.Args("TEXTE").GetString("")
                        T2.mT.Texte = Op.Args("TEXTE").GetString("")
                    End If
                    ' Recentres the title on POSITIONX, POSITIONY and keeps its size. With point
                    ' (400, 300) and bounds 200 by 50, the new rectangle starts at (300, 275).
                    T2.mBounds = New Drawing.Rectangle(P.X - (T2.mBounds.Width / 2), P.Y - (T2.mBounds.Height / 2), T2.mBounds.Width, T2.mBounds.Height)
                    If Nouveau Then
                        ' A new title is added only when TEXTE is present, even when its text came
                        ' from TEXTENOM or a file; otherwise a warning is logged.
                        If Op.Args("TEXTE").IsInit Then
                            mCC.mCarte.mTitre2.Add(T2)
                        Else
                            onInfoLogATTENTION("Pour créer un nouveau titre, vous devez définir l'argument TEXTE.")
                        End If
                    End If
                    If Op.Args("SAVEAS").IsInit Then
                        T2.SaveXML(Config.Fonctions.RenvoiFichier(Op.Args("SAVEAS").GetString(""), "xml"))
                    End If

                End If
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option TITRE, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets the diagram style of one variable and the diagram type of the map or of a named
    ''' polygon, network or point layer, then calls CalculeSTATS on that target. The variable must
    ''' be in the target's GetVarsSupPotentielles() list; its settings are then changed on the
    ''' target's own Vars entry.
    ''' </summary>
    Private Sub GestionDIAGRAMMES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de diagrammes.", Op)
        If Op.IsInit Then
            Try
                'Récupérer les types de diagrammes appliqués
                Dim NomFichier As String
                Dim TDiag As MyGraph.TypeDiagramme
                Dim NomVariable As String
                'On récupère la variable courante et ajoute les diagrammes
                If Op.Args("VAR").IsInit Then
                    NomVariable = Op.Args("VAR").GetString("")
                Else
                    Throw New MyErreurException("L'option DIAGRAMMES requiert la définition d'une variable avec l'argument VAR.", Op)
                End If
                ' VS holds the variables allowed for diagrams and VC the target's full variable
                ' set. The name is checked in VS but the object changed is taken from VC.
                Dim M As Base.Variables.MyVariable
                Dim VS As Base.Variables.MyVariables
                Dim VC As Base.Variables.MyVariables
                If Op.Args("CARTE").IsInit Then
                    VS = mCC.mCarte.Vars.GetVarsSupPotentielles()
                    VC = mCC.mCarte.Vars
                    NomFichier = mCC.mCarte.TaSELRAZO.Fichier
                ElseIf Op.Args("POLYGONE").IsInit Then
                    Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
                    If Not P Is Nothing Then
                        If Not P.TaSELRAZO Is Nothing Then
                            VS = P.Vars.GetVarsSupPotentielles()
                            VC = P.Vars
                            NomFichier = P.TaSELRAZO.Fichier
                        End If
                    Else
                        Throw New MyErreurException("La couche de polygônes " & Op.Args("POLYGONE").GetString("") & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("RESEAU").IsInit Then
                    Dim P As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
                    If Not P Is Nothing Then
                        If Not P.TaSELRAZO Is Nothing Then
                            VS = P.Vars.GetVarsSupPotentielles()
                            VC = P.Vars
                            NomFichier = P.TaSELRAZO.Fichier
                        End If
                    Else
                        Throw New MyErreurException("La couche de réseaux " & Op.Args("RESEAU").GetString("") & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("POINT").IsInit Then
                    Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
                    If Not P Is Nothing Then
                        If Not P.TaSELRAZO Is Nothing Then
                            VS = P.Vars.GetVarsSupPotentielles()
                            VC = P.Vars
                            NomFichier = P.TaSELRAZO.Fichier
                        End If
                    Else
                        Throw New MyErreurException("La couche de points " & Op.Args("POINT").GetString("") & " n'existe pas.", Op)
                    End If
                Else
                    VS = mCC.mCarte.Vars.GetVarsSupPotentielles()
                    VC = mCC.mCarte.Vars
                    NomFichier = mCC.mCarte.TaSELRAZO.Fichier
                End If
                ' A layer without a table leaves VS as Nothing, and a list with no entries is
                ' refused too. These errors, like the others in this Try, are caught by the
                ' generic clause below and only logged as warnings.
                If VS Is Nothing Then Throw New MyErreurException("La couche spécifiée ne possédent pas de table d'attributs associée, vous devez l'enregistrer.", Op)
                If VS.Count = 0 Then
                    Throw New MyErreurException("La couche spécifiée ne possédent pas de variables de type numérique. Il est impossible pour le moment d'y associer des diagrammes.", Op)
                End If

                If Not VS.VariableExiste(NomVariable) Then Throw New MyErreurException("La variable " & NomVariable & " n'appartient pas à la table d'attributs " & NomFichier & ".", Op)
                M = VC.Variable(NomVariable)
                M.mBack.Back.Col1 = Op.Args("COLOR").GetColor(Drawing.Color.Navy)
                M.mBack.Bord.Color1 = Op.Args("BORDERCOLOR").GetColor(Drawing.Color.Black)
                M.mBack.Back.Col2 = Op.Args("HATCHCOLOR").GetColor(Drawing.Color.Black)
                M.mBack.Back.TypeHachure = Op.Args("STYLEHACHURE").GetStyleHachure(Drawing.Drawing2D.HatchStyle.BackwardDiagonal)
                M.HauteurMax = Op.Args("HAUTEURMAX").GetInteger(500) / 10000
                M.LargeurMax = Op.Args("LARGEURMAX").GetInteger(500) / 10000
                ' Presence flags: ISHACHURE and ISBORD switch hatching and border on, ISVIDE
                ' switches the fill off, and MASQUER clears IsVariableSupplementaire.
                M.mBack.Back.IsHachure = Op.Args("ISHACHURE").IsInit
                M.mBack.Bord.IsBord = Op.Args("ISBORD").IsInit
                M.mBack.Back.IsBack = Not Op.Args("ISVIDE").IsInit
                M.IsVariableSupplementaire = Not Op.Args("MASQUER").IsInit
                M.mBack.Back.Opacite = Op.Args("OPACITE").GetInteger(100)

                M.LargeurMax = Op.Args("LARGEURMAX").GetInteger(500)
                M.HauteurMax = Op.Args("HAUTEURMAX").GetInteger(500)
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                Try
                    ' Enum.Parse is called here without ignoreCase, so a name in the wrong case,
                    ' or any name that is not valid, falls back to Disques.
                    TDiag = [Enum].Parse(GetType(MyGraph.TypeDiagramme), Op.Args("TYPEDIAGRAMME").GetString(MyGraph.TypeDiagramme.Disques.ToString))
                Catch ex As Exception
                    TDiag = MyGraph.TypeDiagramme.Disques
                End Try
                ' The target is chosen again with the same argument order as above, so the type
                ' and the statistics go to the layer whose variable was just styled.
                If Op.Args("CARTE").IsInit Then
                    mCC.mCarte.mGraphs.mType = TDiag
                    mCC.mCarte.CalculeSTATS()
                ElseIf Op.Args("POLYGONE").IsInit Then
                    Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
                    P.mGraphs.mType = TDiag
                    P.CalculeSTATS()
                ElseIf Op.Args("RESEAU").IsInit Then
                    Dim P As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
                    P.mGraphs.mType = TDiag
                    P.CalculeSTATS()
                ElseIf Op.Args("POINT").IsInit Then
                    Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
                    P.mGraphs.mType = TDiag
                    P.CalculeSTATS()
                Else
                    mCC.mCarte.mGraphs.mType = TDiag
                    mCC.mCarte.CalculeSTATS()
                End If

            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option DIAGRAMMES, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Applies a named marker (PUCE) to the point layer named by GROUPE and pushes the layer's
    ''' marker settings to its items. A missing or unknown GROUPE is a warning. An unknown marker
    ''' name is ignored without any message, and the items are still updated.
    ''' </summary>
    Private Sub GestionPOINTS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de points.", Op)
        If Op.IsInit Then
            Try
                Dim V As MyVilles
                'We Récupère la couche
                If Not Op.Args("GROUPE").IsInit Then
                    Throw New MyAttentionException("ERREUR:" & vbTab & "Vous devez spécifier un groupe de points ouvert avec l'option GROUPE.", Op)
                Else
                    V = mCC.mCarte.mVilles(Op.Args("GROUPE").GetString(""))
                    If V Is Nothing Then Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString("") & " n'est pas une couche de points.", Op)
                End If

                'On récupère le nom et la puce
                If MyPuce.NomExist(Op.Args("PUCE").GetString("")) Then
                    V.Puce.mPuce = MyPuce.Open(Op.Args("PUCE").GetString(""))
                End If
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                'On affecte au groupe courant
                V.ChangeProprietesItemsPuces()
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POINTS, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads the fill and border settings of the polygon layer named by GROUPE from the option,
    ''' with its current values as defaults. It then copies them to every item's interior and
    ''' border. A missing or unknown group is a warning.
    ''' </summary>
    Private Sub GestionPOLYGONES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        If Op.IsInit Then
            Try
                Dim A As MyPolygones
                'We Récupère la couche
                If Not Op.Args("GROUPE").IsInit Then
                    Throw New MyAttentionException("Vous devez spécifier un groupe de polygônes ouvert avec l'option GROUPE.", Op)
                Else
                    A = mCC.mCarte.mPolygones(Op.Args("GROUPE").GetString(""))
                    If A Is Nothing Then Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString("") & " n'est pas une couche de polygônes.", Op)
                End If
                A.mBack = MyPathBackground.GetFromOption(Op, A.mBack, True)
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                'Ici on applique par rapport au back d'arrière plan
                A.ChangeProprietesItemsInterieur()
                A.ChangeProprietesItemsBordures()
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POLYGONES, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads the line style of the network layer named by GROUPE from the option, with its current
    ''' style as default, then applies it to the items' borders. A missing or unknown group is a
    ''' warning.
    ''' </summary>
    Private Sub GestionRESEAUX(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
        If Op.IsInit Then
            Try
                Dim R As MyReseaux
                If Not Op.Args("GROUPE").IsInit Then
                    Throw New MyAttentionException("Vous devez spécifier un groupe de réseaux ouvert avec l'option GROUPE.", Op)
                Else
                    R = mCC.mCarte.mReseaux(Op.Args("GROUPE").GetString(""))
                    If R Is Nothing Then Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString("") & " n'est pas une couche de réseaux.", Op)
                End If
                R.Trait = MyBordReseau.GetBordFromOption(Op, R.Trait)
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                R.ChangeProprietesItemsBordures()
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option RESEAUX, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Updates the style of the flow layer named by GROUPE. Each setting defaults to its current
    ''' value, so only the arguments given change anything. Border and interior changes are then
    ''' pushed to the layer's items. A missing or unknown group is a warning.
    ''' </summary>
    Private Sub GestionFLUX(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de flux.", Op)
        If Op.IsInit Then
            Try
                Dim F As MyFlux
                If Not Op.Args("GROUPE").IsInit Then
                    Throw New MyAttentionException("Vous devez spécifier un groupe de flux ouvert avec l'option GROUPE.", Op)
                Else
                    F = mCC.mCarte.mFlux(Op.Args("GROUPE").GetString(""))
                    If F Is Nothing Then Throw New MyAttentionException("Le groupe " & Op.Args("GROUPE").GetString("") & " n'est pas une couche de flux.", Op)
                End If
                F.mBack.Back.Col1 = Op.Args("COLOR").GetColor(F.mBack.Back.Col1)
                F.mBack.Back.Col2 = Op.Args("BORDERCOLOR").GetColor(F.mBack.Back.Col2)
                ' TENSION is given in hundredths. A current tension of 0.5 gives the default 50,
                ' and TENSION=75 sets 0.75. "/" gives a Double, so nothing is truncated.
                F.Tension = Op.Args("TENSION").GetInteger(F.Tension * 100) / 100
                F.mBack.Back.Opacite = Op.Args("OPACITE").GetInteger(F.mBack.Back.Opacite)
                F.mBack.Bord.DWidth1 = Op.Args("LARGEURMAX").GetInteger(F.mBack.Bord.DWidth1)
                F.mBack.Bord.DWidth2 = Op.Args("LARGEURMIN").GetInteger(F.mBack.Bord.DWidth2)
                F.VitesseRetrecissement = Op.Args("VITESSE").GetInteger(F.VitesseRetrecissement)
                Try
                    ' An unknown TYPELIGNE name sets DroiteNormale, not the previous line type.
                    F.TypeDeLigne = [Enum].Parse(GetType(MyFlu.TypeLigneEnum), Op.Args("TYPELIGNE").GetString(F.TypeDeLigne.ToString))
                Catch ex As Exception
                    F.TypeDeLigne = MyFlu.TypeLigneEnum.DroiteNormale
                End Try
                F.LineJoin = Op.Args("LINEJOIN").GetLineJoin(F.LineJoin)
                F.DashStyle = Op.Args("DASHSTYLE").GetDashStyle(F.DashStyle)
                F.StartCap = Op.Args("STARTCAP").GetLineCap(F.StartCap)
                F.EndCap = Op.Args("ENDCAP").GetLineCap(F.EndCap)
                F.DashCap = Op.Args("DASHCAP").GetDashCap(F.DashCap)
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                F.ChangeProprietesItemsBordures()
                F.ChangeProprietesItemsInterieur()
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                onInfoLogATTENTION("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option FLUX, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Projects the map with the projection whose number is ID, using the ANGLE, UNITE and
    ''' COORDONNEES enum names. An invalid name for any of these falls back to NonDefini or
    ''' Système_Local. A missing ID or one unknown to ProjByID stops the procedure. NOTRANSFORM,
    ''' when present, passes False as the transform flag.
    ''' </summary>
    Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de projection.", Op)
        If Op.IsInit Then
            Try
                Dim U As GeoProjections.IProjection.UniteAngle
                Dim C As GeoProjections.IProjection.TypeCoordonnees
                Dim ProjID As Integer
                Dim L As GeoProjections.IProjection.UniteLongueur
                U = GeoProjections.IProjection.UniteAngle.NonDefini
                C = GeoProjections.IProjection.TypeCoordonnees.Système_Local
                L = GeoProjections.IProjection.UniteLongueur.NonDefini

                If Op.Args("ID").IsInit Then
                    'Récupération des options de la projection
                    Try
                        ' The default passed to GetString is the name of the starting value, so a
                        ' missing argument parses back to that same value.
                        U = [Enum].Parse(GetType(GeoProjections.IProjection.UniteAngle), Op.Args("ANGLE").GetString(U.ToString))
                    Catch ex As Exception
                        U = GeoProjections.IProjection.UniteAngle.NonDefini
                    End Try
                    Try
                        L = [Enum].Parse(GetType(GeoProjections.IProjection.UniteLongueur), Op.Args("UNITE").GetString(L.ToString))
                    Catch ex As Exception
                        L = GeoProjections.IProjection.UniteLongueur.NonDefini
                    End Try
                    Try
                        C = [Enum].Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), Op.Args("COORDONNEES").GetString(C.ToString))
                    Catch ex As Exception
                        C = GeoProjections.IProjection.TypeCoordonnees.Système_Local
                    End Try
                    ProjID = Op.Args("ID").GetInteger(-1)
                    If Not GeoProjections.Declarations.Projections.ProjByID(ProjID) Is Nothing Then
                        MyProjette.Projection(mCC, ProjID, L, U, C, Not Op.Args("NOTRANSFORM").IsInit, False)
                    Else
                        Throw New MyErreurException("L'identifiant de projection " & ProjID.ToString & " n'est pas valide.", Op)
                    End If
                Else
                    Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
                End If
            Catch ex As MyErreurException
                Throw ex
            Catch ex As Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Like GestionPOLYGONES, but it works on the map's own background and items, with no layer
    ''' selection.
    ''' </summary>
    Private Sub GestionZONES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        If Op.IsInit Then
            Try
                'Ici pas de couche, on gère directement la carte
                mCC.mCarte.mBack = MyPathBackground.GetFromOption(Op, mCC.mCarte.mBack, True)
                If Op.IsMessages() Then onInfoLog(Op.GetMessages())
                'Ici on applique par rapport au back d'arrière plan
                mCC.mCarte.ChangeProprietesItemsInterieur()
                mCC.mCarte.ChangeProprietesItemsBordures()
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POLYGONES, " & vbNewLine &
                               "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Selects the layer an option works on: the first present of CARTE, POLYGONE, RESEAU, POINT,
    ''' FLUX or CERCLE. With none of them it returns the map. A named layer that does not exist
    ''' gives Nothing, which callers must check. CARTE returns mCarte as it is, so callers first
    ''' make sure a map is open.
    ''' </summary>
    Private Function GetIAttributable(ByVal Op As MyOption) As IAttributable
        If Op.Args("CARTE").IsInit Then
            Return mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim P As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("POINT").IsInit Then
            Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("FLUX").IsInit Then
            Dim P As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("CERCLE").IsInit Then
            Dim P As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        Else
            Return mCC.mCarte
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same selection order and fallback as GetIAttributable, but the result is typed as a
    ''' labellable object for GestionSETETIQUETTES.
    ''' </summary>
    Private Function GetIEtiquettable(ByVal Op As MyOption) As Base.Divers.IEtiquettable
        If Op.Args("CARTE").IsInit Then
            Return mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim P As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("POINT").IsInit Then
            Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("FLUX").IsInit Then
            Dim P As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        ElseIf Op.Args("CERCLE").IsInit Then
            Dim P As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString(""))
            If Not P Is Nothing Then
                Return P
            End If
        Else
            Return mCC.mCarte
        End If
        Return Nothing
    End Function
    Protected Sub onCarteProducted(ByVal GR As CartesControl)
        RaiseEvent CarteProducted(GR)
    End Sub
    ''' <summary>
    ''' Adds the "ATTENTION:" prefix and a tab, the same layout the warning exception uses, so
    ''' logged warnings look alike.
    ''' </summary>
    Protected Sub onInfoLogATTENTION(ByVal Info As String)
        RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
    End Sub
    Protected Sub onInfoLogNOTE(ByVal Info As String)
        RaiseEvent InfoLog("NOTE:" & vbTab & Info)
    End Sub
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    ''' <summary>
    ''' Disposes the map and then the control passed to the constructor, so the caller must not use
    ''' that control afterwards.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mCC.mCarte.Dispose()
        mCC.Dispose()
    End Sub
End Class

End Namespace
