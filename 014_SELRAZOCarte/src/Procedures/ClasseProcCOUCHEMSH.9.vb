' Runs a COUCHEMSH procedure against the map of the CartesControl mCC. SetProcOptions walks the
' options in execution order, and ExecuteOption routes each one, by name prefix, to a handler that
' opens, selects, styles, analyses, zooms or saves layers. Handlers share state between options:
' IA is the current layer, IE the layer that receives labels, IsSelection with ArrayIndexSelection
' can limit an option to selected objects, and the Retained fields carry a WHERE result to a later
' FROMRETAIN. So OUVRE or SELECT must come before any option that needs a current layer.
' MyErreurException stops the run, while MyAttentionException is logged and skipped.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Geocodage
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Legendes

Namespace Procedures
''' <summary>
''' Classe implémentant la procédure de construction d'une carte.
''' </summary>
''' <remarks></remarks>
Partial Public Class ClasseProcCOUCHEMSH
    Implements IDisposable

    ''' <summary>
    ''' Current layer that most handlers act on. OUVRE and SELECT reassign it, and so does REDRAW
    ''' without CALQUES. SUPPRIMER, OPENRASTERS and a base-map raster opening clear it.
    ''' SetProcOptions seeds it from the control when the user already has a selection. Handlers
    ''' that need it throw an ERREUR when it is Nothing.
    ''' </summary>
    Private IA As Base.Divers.IAttributable
    ''' <summary>
    ''' Layer that SETETIQUETTES attaches new labels to. It is set and cleared together with IA when
    ''' a layer is opened, selected or removed. REDRAW and a failed SELECT change IA without
    ''' touching it, so the two can differ.
    ''' </summary>
    Private IE As Base.Divers.IEtiquettable

    'paramètres pour la clause WHERE FROMRETAIN

    'paramètres pour la clause NOREDRAW
    Public Sub New(ByVal Gr As CartesControl)
        ' Keeps the control whose map every handler reads and writes. IA and IE start as Nothing
        ' and are only filled by SetProcOptions and the option handlers.
        mCC = Gr
    End Sub

    ''' <summary>
    ''' Lets a caller push a status message out through the AffichePanel event; Index and Info are
    ''' forwarded unchanged.
    ''' </summary>
    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

#Region "Gestion des Options des Procédures"
#Region "Gestion globale des Options et des Erreurs"

    ''' <summary>
    ''' Entry point. It records the procedure, logs a start NOTE with the date, and adopts any
    ''' object selection the user already made on the control. It then executes every option in
    ''' execution order, redraws once at the end unless NOREDRAW ran, and logs the elapsed time. Any
    ''' failure other than a warning ends the loop early, after a redraw attempt, and leaves as an
    ''' InvalidCastException carrying the original message.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        'analyse de la proc
        mP = P

        ' The start time is kept so that the end NOTE can report the total duration through
        ' FormatIntervalTemps.
        Dim DEBUT As DateTime = Now
        Dim FIN As TimeSpan
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" + vbTab + "Début de la Proc COUCHEMSH, " + DEBUT.ToLongDateString() + " " + DEBUT.ToLongTimeString)
        onInfoLog("")

        ' Both checks guard the selection seeding, since a procedure may start before any map is
        ' open. Without a map, IA stays as it was and no selection mode is entered.
        If Not mCC Is Nothing Then
            If Not mCC.mCarte Is Nothing Then
                'on essaye de créer un Item à partir du curseur de la souris
                IA = mCC.GetIAttributableSelected()
                ' Selection mode is entered only when the control reports a selected layer and
                ' holds at least one selected ID. An empty selection leaves the whole layer as the
                ' target of later options.
                If IA IsNot Nothing AndAlso mCC.mSelectedIDs.Count > 0 Then
                    IsSelection = True
                    ArrayIndexSelection = mCC.mSelectedIDs
                End If
            End If
        End If

        ' Indices run from 1 to GetNbLignesMultipleExecution. Each option sees the IA, IE and
        ' selection state left by the options executed before it.
        For MyIndex As Integer = 1 To mP.GetNbLignesMultipleExecution
            Dim Op As MyOption = mP.GetItemByExecutionOrder(MyIndex)

            ' Each option runs in its own Try, so a warning from one option does not prevent the
            ' next one from running.
            Try
                ExecuteOption(Op)
            Catch errExp As MyErreurException
                ' On an ERREUR the map is still redrawn, when redrawing is enabled, so the user
                ' sees the state reached before the failing option.
                If Not mCC.mCarte Is Nothing Then
                    If IsRedessine Then
                        mCC.mCarte.ReDraw()
                    End If
                End If
                ' Rethrown as InvalidCastException with only the message kept, which ends the
                ' whole procedure. The message already holds the ERREUR prefix and the option name
                ' when the handler used the two-argument constructor.
                Throw New InvalidCastException(errExp.Message)
            Catch attExp As MyAttentionException
                ' Warnings are only logged and the loop continues with the next option. Anything
                ' the handler changed before throwing stays in place.
                onInfoLog(attExp.Message)
            Catch ex As Exception
                If Not mCC.mCarte Is Nothing Then
                    If IsRedessine Then
                        mCC.mCarte.ReDraw()
                    End If
                End If
                ' Unexpected exceptions are handled like an ERREUR: redraw if enabled, then
                ' rethrow as InvalidCastException. Examples are a failed Enum.Parse in
                ' LISTECOUCHES or OPENRASTERS, or a bad cast to IDiscretisable.
                Throw New InvalidCastException(ex.Message)
            End Try
        Next
        ' This is the one redraw done after a successful run; a NOREDRAW earlier in the procedure
        ' suppresses it.
        If Not mCC.mCarte Is Nothing Then
            If IsRedessine Then
                mCC.mCarte.ReDraw()
            End If
        End If

        ' Reached only when no option threw an ERREUR or an unexpected exception, so the end NOTE
        ' marks a complete run.
        FIN = Now.Subtract(DEBUT)
        onInfoLog("")
        onInfoLog("NOTE:" + vbTab + "Fin de la Proc COUCHEMSH, le traitement a pris : " + Fonctions.FormatIntervalTemps(FIN))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Routes one option to its handler by testing the option name with StartsWith in a fixed
    ''' sequence. The first matching prefix wins, so a longer name that begins with a shorter one
    ''' must be tested before it. A name matching no prefix is ignored without any log line.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        ' An option the parser could not initialise is refused before dispatch. This message has
        ' no ERREUR prefix because it uses the one-argument constructor.
        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " + Op.NomAvecCasse + " n'est pas correctement utilisée.")
        End If

        If Op.Nom.StartsWith("OUVRE") Then
            GestionOUVRE(Op)
        ElseIf Op.Nom.StartsWith("FICHES") Then
            GestionFICHES(Op)
        ElseIf Op.Nom.StartsWith("OPENRASTERS") Then
            ' OPENRASTERS is served by GestionOPENSTREETMAP, which opens online tile rasters
            ' rather than local raster files.
            GestionOPENSTREETMAP(Op)
        ElseIf Op.Nom.StartsWith("JOINTUREFICHIER") Then
            GestionJOINTUREFICHIER(Op)
        ElseIf Op.Nom.StartsWith("SCHEMACOULEURS") Then
            GestionSCHEMACOULEURS(Op)
        ElseIf Op.Nom.StartsWith("SCHEMAPUCES") Then
            GestionSCHEMAPUCES(Op)
        ElseIf Op.Nom.StartsWith("SUPPRIMER") Then
            GestionSUPPRIMERCOUCHE(Op)
        ElseIf Op.Nom.StartsWith("SELECT") Then
            GestionSELECT(Op)
        ElseIf Op.Nom.StartsWith("SETID") Then
            GestionSETID(Op)
        ElseIf Op.Nom.StartsWith("SETVARANALYSE") Then
            GestionSETVARANALYSE(Op)
        ElseIf Op.Nom.StartsWith("SETVARCATEGORIE") Then
            GestionSETVARCATEGORIE(Op)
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
            ' SETSECTEURSAFFRONTES must be tested before SETSECTEURS; otherwise the shorter prefix
            ' would match it and set plain sector diagrams.
            GestionSETBATONS(Op)
        ElseIf Op.Nom.StartsWith("SETSECTEURSAFFRONTES") Then
            GestionSETSECTEURSAFFRONTES(Op)
        ElseIf Op.Nom.StartsWith("SETSECTEURS") Then
            GestionSETSECTEURS(Op)
        ElseIf Op.Nom.StartsWith("LEGENDEDIAGRAMMES") Then
            ' Same ordering rule: LEGENDEDIAGRAMMES is tested before LEGENDE, which is its prefix.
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
            ' REDUCTION is the last prefix tested. Any other name falls through the whole chain
            ' and the option is skipped silently.
            GestionREDUCTION(Op)

        End If
    End Sub

    ''' <summary>
    ''' Error that stops the procedure: SetProcOptions redraws if allowed and rethrows it. Handlers
    ''' rethrow it unchanged from their own Try blocks, so their generic Catch does not downgrade it
    ''' to a warning.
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
        ''' Builds a two-line log message that names the option. For option OUVRE and message X:
        ''' ERREUR, tab, "Option OUVRE. Le traitement va être interrompu.", a line break, then
        ''' ERREUR, tab, X.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" + vbTab + "Option " + Op.Nom + ". Le traitement va être interrompu." _
                       + vbCrLf + "ERREUR:" + vbTab + message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Warning that abandons only the current option; SetProcOptions logs its message and moves on
    ''' to the next option.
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
        ''' Same two-line layout as the error version, but with the ATTENTION prefix and a text
        ''' saying that processing continues.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" + vbTab + "Option " + Op.Nom + ". Le traitement continue." _
                       + vbCrLf + "ATTENTION:" + vbTab + message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
#End Region

    'Partie 2 de la gestion des arguments
    'partie spécifique aux arguments
#Region "Gestion détaillée des Options"

#Region "Gestion de la visualisation"

    ''' <summary>
    ''' MISEENPAGE sets the drawing frame and image size of the map. Each missing argument keeps its
    ''' current value, so giving only CARTEWIDTH changes the width alone. When the control sits in a
    ''' form, AJUSTERFENETRE replaces all explicit values by a layout computed from the form's
    ''' client size.
    ''' </summary>
    Private Sub GestionMISEENPAGE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas positionner les éléments.", Op)
        Else
            If Op.IsInit Then
                ' Defaults are the current frame and image size, read before anything changes, so
                ' partial arguments merge with the existing layout.
                Dim CarteLeft As Integer = Op.Args("CARTELEFT").GetInteger(mCC.mCarte.mCadreDessin.X)
                Dim CarteTop As Integer = Op.Args("CARTETOP").GetInteger(mCC.mCarte.mCadreDessin.Y)
                Dim CarteWidth As Integer = Op.Args("CARTEWIDTH").GetInteger(mCC.mCarte.mCadreDessin.Width)
                Dim CarteHeight As Integer = Op.Args("CARTEHEIGHT").GetInteger(mCC.mCarte.mCadreDessin.Height)
                Dim ImageWidth As Integer = Op.Args("IMAGEWIDTH").GetInteger(mCC.mCarte.mWidth)
                Dim ImageHeight As Integer = Op.Args("IMAGEHEIGHT").GetInteger(mCC.mCarte.mHeight)

                ' The explicit layout below is skipped entirely in this case, including the option
                ' messages and AJUSTERCARTE.
                If Op.Args("AJUSTERFENETRE").IsInit AndAlso Not mCC.ParentForm Is Nothing Then
                    'Calcul dynamique de la zone d'affichage en fonction des dimensions de la carte
                    mCC.AjusterPage(mCC.ParentForm.ClientSize, False)
                Else
                    ' Parser messages are logged only on this branch.
                    If Op.IsMessages Then onInfoLog(Op.GetMessages)
                    ' Frame first, then image size, both without redraw; the final redraw in
                    ' SetProcOptions shows the result.
                    mCC.mCarte.SetCadreDessin(New Rectangle(CarteLeft, CarteTop, CarteWidth, CarteHeight))
                    mCC.mCarte.SetTailleCadreSansRedraw(ImageWidth, ImageHeight)
                    ' AJUSTERCARTE then adapts the map's ratio to the new frame, again without
                    ' redraw, so it must follow the two calls above.
                    If Op.Args("AJUSTERCARTE").IsInit Then
                        mCC.mCarte.AjusterRapportSansRedraw()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SETPROJECTION applies the projection identified by ID to the map through MyProjette. ANGLE,
    ''' UNITE and COORDONNEES give the angle unit, length unit and coordinate type by enum name, and
    ''' an unparsable name falls back silently. A missing or unknown ID is an ERREUR; other
    ''' unexpected failures only log an ATTENTION.
    ''' </summary>
    Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de projection.", Op)
        Else
            If Op.IsInit Then
                Try
                    ' Both units start at their enum's zero member, whose name also serves as the
                    ' default text passed to GetString.
                    Dim UniteAngle As IProjection.UniteAngle = 0
                    Dim TypeCoord As IProjection.TypeCoordonnees
                    Dim ID As Integer
                    Dim UniteLongueur As IProjection.UniteLongueur = 0
                    ' TypeCoord starts at member 2, so an absent COORDONNEES parses back to 2. A
                    ' COORDONNEES holding a bad name makes the Catch below set member 1 instead.
                    TypeCoord = 2

                    'Une projection a été saisie
                    If Op.Args("ID").IsInit Then
                        Try
                            ' This Enum.Parse overload is case-sensitive, so ANGLE must match a
                            ' member name exactly. A mismatch throws, and the Catch restores the
                            ' zero member.
                            UniteAngle = System.Enum.Parse(GetType(IProjection.UniteAngle), Op.Args("ANGLE").GetString(UniteAngle.ToString))
                        Catch ex As Exception
                            UniteAngle = 0
                        End Try
                        Try
                            UniteLongueur = System.Enum.Parse(GetType(IProjection.UniteLongueur), Op.Args("UNITE").GetString(UniteLongueur.ToString))
                        Catch ex As Exception
                            UniteLongueur = 0
                        End Try
                        Try
                            TypeCoord = System.Enum.Parse(GetType(IProjection.TypeCoordonnees), Op.Args("COORDONNEES").GetString(TypeCoord.ToString))
                        Catch ex As Exception
                            TypeCoord = 1
                        End Try
                        ' The ID is checked against the projection table before use, so an unknown
                        ' value becomes an ERREUR here rather than a failure inside MyProjette.
                        ID = Op.Args("ID").GetInteger(-1)
                        If Declarations.Projections.ProjByID(ID) IsNot Nothing Then
                            ' The NOTRANSFORM flag is inverted: without it the sixth argument is
                            ' True, with it False.
                            MyProjette.Projection(mCC, ID, UniteLongueur, UniteAngle, TypeCoord, Not Op.Args("NOTRANSFORM").IsInit, False)
                        Else
                            Throw New MyErreurException("L'identifiant de projection " + ID.ToString + " n'est pas valide.", Op)
                        End If
                    Else
                        Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
                    End If
                Catch errExp As MyErreurException
                    ' ERREURs are rethrown so that the outer Catch does not turn them into a mere
                    ' log line.
                    Throw errExp
                Catch ex As Exception
                    ' Other exceptions, for example from MyProjette, only log a warning. The
                    ' procedure goes on with whatever projection state the failure left.
                    onInfoLog("ATTENTION:" + vbTab + "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' LISTECOUCHES collects the NomCouche of every layer of one type (Cercle, Flux, Point,
    ''' Polygone or Reseau). It publishes them as a comma-separated macro variable through a %Let
    ''' statement sent to the host. With CLEAR the layers of that type are removed and the list is
    ''' emptied, so no variable is set.
    ''' </summary>
    Private Sub GestionLISTECOUCHES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        End If

        If Op.Args("COUCHE").IsInit Then
            ' The variable name is NOM when given and non-empty, otherwise the COUCHE value
            ' itself. For example, COUCHE=POINT without NOM gives a variable named POINT.
            Dim NomVar As String = Op.Args("NOM").GetString("")
            If NomVar = "" Then
                NomVar = Op.Args("COUCHE").GetString("LISTE")
            End If
            Dim AL As New ArrayList
            Dim Liste As String = ""
            Dim iLoop As Integer = 0

            ' COUCHE is parsed against TypeDeParent, ignoring case. An unknown name throws
            ' ArgumentException, which SetProcOptions turns into a stopping error. Types other
            ' than the five cases below leave the list empty, so no %Let is sent.
            Dim TypeParent As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), Op.Args("COUCHE").GetString(""), True)
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Cercle
                    ' Names are copied to AL first and removed afterwards. Removing entries while
                    ' the dictionary enumerator is live would invalidate it.
                    Dim E1 As IDictionaryEnumerator = mCC.mCarte.mCercles.GetEnumerator
                    Do While E1.MoveNext
                        Dim de As DictionaryEntry = CType(E1.Current, DictionaryEntry)
                        AL.Add(CType(de.Value, Base.Divers.IAttributable).NomCouche)
                    Loop
                    ' After the removal, AL is cleared so that the deleted layers are not
                    ' published.
                    If Op.Args("CLEAR").IsInit Then
                        For iLoop = 0 To AL.Count - 1
                            mCC.mCarte.mCercles.Remove(AL(iLoop))
                        Next
                        AL.Clear()
                    End If
                Case Fonctions.TypeDeParent.Flux
                    Dim E1 As IDictionaryEnumerator = mCC.mCarte.mFlux.GetEnumerator
                    Do While E1.MoveNext
                        Dim de As DictionaryEntry = CType(E1.Current, DictionaryEntry)
                        AL.Add(CType(de.Value, Base.Divers.IAttributable).NomCouche)
                    Loop
                    If Op.Args("CLEAR").IsInit Then
                        For iLoop = 0 To AL.Count - 1
                            mCC.mCarte.mFlux.Remove(AL(iLoop))
                        Next
                        AL.Clear()
                    End If
                Case Fonctions.TypeDeParent.Point
                    Dim E1 As IDictionaryEnumerator = mCC.mCarte.mVilles.GetEnumerator
                    Do While E1.MoveNext
                        Dim de As DictionaryEntry = CType(E1.Current, DictionaryEntry)
                        AL.Add(CType(de.Value, Base.Divers.IAttributable).NomCouche)
                    Loop
                    If Op.Args("CLEAR").IsInit Then
                        For iLoop = 0 To AL.Count - 1
                            mCC.mCarte.mVilles.Remove(AL(iLoop))
                        Next
                        AL.Clear()
                    End If
                Case Fonctions.TypeDeParent.Polygone
                    Dim E1 As IDictionaryEnumerator = mCC.mCarte.mPolygones.GetEnumerator
                    Do While E1.MoveNext
                        Dim de As DictionaryEntry = CType(E1.Current, DictionaryEntry)
                        AL.Add(CType(de.Value, Base.Divers.IAttributable).NomCouche)
                    Loop
                    If Op.Args("CLEAR").IsInit Then
                        For iLoop = 0 To AL.Count - 1
                            mCC.mCarte.mPolygones.Remove(AL(iLoop))
                        Next
                        AL.Clear()
                    End If
                Case Fonctions.TypeDeParent.Reseau
                    Dim E1 As IDictionaryEnumerator = mCC.mCarte.mReseaux.GetEnumerator
                    Do While E1.MoveNext
                        Dim de As DictionaryEntry = CType(E1.Current, DictionaryEntry)
                        AL.Add(CType(de.Value, Base.Divers.IAttributable).NomCouche)
                    Loop
                    If Op.Args("CLEAR").IsInit Then
                        For iLoop = 0 To AL.Count - 1
                            mCC.mCarte.mReseaux.Remove(AL(iLoop))
                        Next
                        AL.Clear()
                    End If
            End Select

            ' Joins AL with commas and no trailing one: A, B, C gives A,B,C, and a single element
            ' gives just that name.
            If AL.Count > 0 Then
                For iLoop = 0 To AL.Count - 2
                    Liste += AL(iLoop) + ","
                Next
                Liste += AL(AL.Count - 1)
            End If
            If Not Liste = "" Then
                ' For NOM=L and point layers V1 and V2 this gives "%Let L = V1,V2 ;". It is sent
                ' through the Compile event with Silent False and Forced True.
                Dim Compile As String = "%Let " + NomVar + " = " + Liste + " ;"
                onCompile(Compile, False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' RASTER adjusts an existing raster group named by NOMCOUCHE: the transparent colour,
    ''' transparency flag and opacity of each raster in it, and the visibility of its bitmap layer.
    ''' An unknown group logs a warning and returns.
    ''' </summary>
    Private Sub GestionRASTER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        End If

        Dim NomGroupe As String = Op.Args("NOMCOUCHE").GetString("")
        ' The check uses the raw NOMCOUCHE text; an unknown or empty name ends the option with a
        ' warning only.
        If Not mCC.mCarte.mRasters.CleExiste(NomGroupe) Then
            onInfoLogATTENTION("La couche de rasters " + NomGroupe + " n'existe pas.")
            Exit Sub
        End If
        Dim G As MyRasters = mCC.mCarte.mRasters.Item(NomGroupe)
        Dim IsColorTransparent As Boolean = Op.Args("ISCOLORTRANSPARENT").IsInit
        Dim ColorTransparent As Color = Op.Args("COLORTRANSPARENT").GetColor(Color.White)
        Dim OpactiteTransparence As Integer = Op.Args("OPACITE").GetInteger(100)

        Dim ZoomInf As Integer = Op.Args("ZOOMINF").GetInteger(10)
        Dim ZoomSup As Integer = Op.Args("ZOOMSUP").GetInteger(10000)

        ' The three settings are written together: once any of the three arguments is given, the
        ' absent ones take their defaults. For example, OPACITE=40 alone sets opacity 40,
        ' IsTransparent False and colour white on each raster of the group.
        If Op.Args("OPACITE").IsInit Or _
            Op.Args("ISCOLORTRANSPARENT").IsInit Or _
            Op.Args("COLORTRANSPARENT").IsInit Then

            Dim MySIO As MyRaster
            For Each MySIO In G
                MySIO.ColorTransparent = ColorTransparent
                MySIO.IsTransparent = IsColorTransparent
                MySIO.Opacite = OpactiteTransparence
            Next
        End If
        ' The group's bitmap layer is looked up with the group object as key. When none exists,
        ' the visibility arguments are ignored.
        Dim MyBMP As MyBMPCalque = mCC.mCarte.ListeBMP.Item(G)
        If Not MyBMP Is Nothing Then
            ' VISIBLE wins over NOTVISIBLE when both are given. The final bitmap is recomposed
            ' only when the flag actually changes.
            If Op.Args("VISIBLE").IsInit Then
                If Not MyBMP.Visible Then
                    MyBMP.Visible = True
                    mCC.mCarte.RedrawBMPFinal()
                End If
            ElseIf Op.Args("NOTVISIBLE").IsInit Then
                If MyBMP.Visible Then
                    MyBMP.Visible = False
                    mCC.mCarte.RedrawBMPFinal()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' OUVRE opens data into the map, in three cases. FICHIER alone opens a .msh vector layer,
    ''' FICHIER with MIC opens a saved map, and MIR opens a raster folder (DOSSIER) or a raster file
    ''' (FICHIER). ISFONDCARTE makes the opened item the base map instead of an added layer. DOSSIER
    ''' without MIR does nothing.
    ''' </summary>
    Private Sub GestionOUVRE(ByVal Op As MyOption)
        Dim FICHIER As MyArg = Op.Args("FICHIER")
        Dim DOSSIER As MyArg = Op.Args("DOSSIER")

        ' At least one of FICHIER and DOSSIER is needed; otherwise the option is ignored with no
        ' message.
        If FICHIER.IsInit Or DOSSIER.IsInit Then

            '##################################################
            'OUVRE MSH
            '##################################################
            Dim path As String
            ' The MSH case is chosen only when neither MIC nor MIR is present, so adding MIC or
            ' MIR to a FICHIER switches the kind of file opened.
            If FICHIER.IsInit And Not Op.Args("MIC").IsInit And Not Op.Args("MIR").IsInit Then
                ' RenvoiFichier resolves the name with the msh extension. The existence check that
                ' follows makes a missing file an ERREUR before any map state changes.
                path = Config.Fonctions.RenvoiFichier(FICHIER.GetString(""), "msh")
                If Not IO.File.Exists(path) Then
                    Throw New MyErreurException("Le fond de carte " + FICHIER.GetString("") + " n'existe pas.", Op)
                End If
                Dim NomCouche As String = Op.Args("NOMCOUCHE").GetString("")
                ' With ISFONDCARTE the file becomes the map itself through OuvreMSH, replacing the
                ' current map. Without it, AjouteMSH adds a layer to the open map.
                If Op.Args("ISFONDCARTE").IsInit Then
                    Dim T As New MyTable
                    'Renvoi la vectorisation du fond de carte
                    T.Fichier = path.Replace(".msh", ".selrazo")

                    ' The path is passed in upper case. A Nothing result leaves IA Nothing and IE
                    ' unchanged, with no error on this branch.
                    IA = mCC.OuvreMSH(path.ToUpper, NomCouche, False)
                    If IA IsNot Nothing Then
                        IE = IA
                        IsSelection = False
                        mCC.ClearSelected()
                        ' The attribute table of the new base map is closed right away, as SELECT
                        ' does after binding.
                        If Not IA.TableSELRAZO Is Nothing Then
                            IA.TableSELRAZO.CloseTable()
                        End If
                    End If
                Else
                    'Renvoie une couche supplémentaire liée à une table vectorisée
                    IA = mCC.AjouteMSH(path.ToUpper, NomCouche, False)
                    ' The added layer becomes current and any earlier object selection is dropped.
                    ' A Nothing result instead is an ERREUR naming the path.
                    If IA IsNot Nothing Then
                        IE = IA
                        IsSelection = False
                        mCC.ClearSelected()
                    Else
                        Throw New MyErreurException("L'ouverture du fichier " + path + " a échouée, vérifiez le format.", Op)
                    End If
                End If

                '##################################################
                'OUVRE MIC
                '##################################################
            ElseIf FICHIER.IsInit And Op.Args("MIC").IsInit Then
                ' MIC case: OuvreMIC replaces the current map with the saved map.
                path = Config.Fonctions.RenvoiFichier(FICHIER.GetString(""), "mic")
                If Not IO.File.Exists(path) Then
                    Throw New MyErreurException("La carte " + FICHIER.GetString("") + " n'existe pas.", Op)
                End If
                mCC.OuvreMIC(path.ToUpper, False, False)

                ' IA and IE are reset first, so an empty map leaves no stale layer. The whole map
                ' becomes current only when it holds at least one object.
                IA = Nothing
                IE = Nothing
                If Not mCC.mCarte Is Nothing Then
                    If mCC.mCarte.Count > 0 Then
                        IA = mCC.mCarte
                        IE = IA
                        IsSelection = False
                        mCC.ClearSelected()
                    End If
                End If

                '##################################################
                'OUVRE MIR DOSSIER
                '##################################################
            ElseIf Op.Args("MIR").IsInit Then
                ' Inside the MIR case, DOSSIER takes precedence over FICHIER when both are given.
                If Op.Args("DOSSIER").IsInit Then
                    path = Config.Fonctions.RenvoiPath(DOSSIER.GetString(""))
                    If Not Directory.Exists(path) Then
                        Throw New MyErreurException("Le répertoire " + DOSSIER.GetString("") + " n'existe pas.", Op)
                    End If
                    Dim NomGroupe As String = Op.Args("NOMCOUCHE").GetString("")
                    ' ISFONDCARTE opens the folder as a new blank raster base map; IA, IE and the
                    ' selection are not changed on this path.
                    If Op.Args("ISFONDCARTE").IsInit Then
                        'Renvoi la première couche du fond de carte
                        mCC.OuvreRepertoireRasterVierge(path)
                    Else 'Renvoie une couche supplémentaire 
                        'Renvoi une couche supplémentaire liée à un raster
                        Dim DirI As New DirectoryInfo(path)
                        ' The given name is kept for the new group only when NOMCOUCHE is
                        ' non-empty and not yet used. Otherwise GetFreeGroupe derives a free name
                        ' from the folder name. For example, an existing group ORTHO and a folder
                        ' TILES lead to a name that GetFreeGroupe builds from TILES.
                        Dim CreerUnNouveauGroupe As Boolean = False
                        If Not NomGroupe = "" Then
                            If Not mCC.mCarte.mRasters.CleExiste(NomGroupe) Then
                                CreerUnNouveauGroupe = True
                            End If
                        End If

                        ' Both an empty NOMCOUCHE and an existing group name end up here.
                        If Not CreerUnNouveauGroupe Then
                            NomGroupe = mCC.mCarte.mRasters.GetFreeGroupe(DirI.Name)
                        End If
                        ' The empty group is registered under its name before Open fills it from
                        ' the folder; IA is left unchanged.
                        mCC.mCarte.mRasters.Add(NomGroupe, New MyRasters)
                        mCC.mCarte.mRasters.Open(path, mCC.mCarte, False, NomGroupe)
                    End If
                ElseIf Op.Args("FICHIER").IsInit Then
                    'Renvoie une couche supplémentaire liée à un raster
                    path = Config.Fonctions.RenvoiFichier(FICHIER.GetString(""), "mir")
                    If Not IO.File.Exists(path) Then
                        Throw New MyErreurException("Le raster " + FICHIER.GetString("") + " n'existe pas.", Op)
                    End If
                    Dim DirI As New FileInfo(path)
                    ' Beyond existence, IsMIRRasterFile checks the file's format, and a file that
                    ' fails the check is an ERREUR.
                    If Not MyGroupesRasters.IsMIRRasterFile(DirI) Then
                        Throw New MyErreurException("Le fichier " + FICHIER.GetString("") + " n'est pas un raster Cynorel.", Op)
                    End If
                    Dim NomCouche As String = Op.Args("NOMCOUCHE").GetString("")
                    ' As a base map, the current map is reinitialised before the raster is opened.
                    ' IA, IE and the selection are then cleared because no vector layer remains
                    ' current.
                    If Op.Args("ISFONDCARTE").IsInit Then
                        'Renvoi la première couche du fond de carte
                        mCC.ReinitialisationCarte(False)
                        mCC.OuvreRasterMIR(path, NomCouche, False)

                        IA = Nothing
                        IE = Nothing
                        IsSelection = False
                        mCC.ClearSelected()
                    Else
                        ' As an added raster, the current layer and the selection stay as they
                        ' were.
                        mCC.OuvreRasterMIR(path, NomCouche, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' OPENRASTERS opens online tile rasters of the given TYPE (default OpenStreetMap) and sets the
    ''' first active raster's opacity from OPACITE. With ISFOND the view is limited to the LON1,
    ''' LAT1, LON2, LAT2 box, clamped to the world range; without it, only the type is passed.
    ''' Afterwards no layer is current.
    ''' </summary>
    Private Sub GestionOPENSTREETMAP(ByVal Op As MyOption)
        ' Opacity is read as an integer with default 100 and held as a Double for the assignment
        ' at the end.
        Dim Opacite As Double = Op.Args("OPACITE").GetInteger(100)
        If Op.Args("ISFOND").IsInit Then
            Dim Lon1 As Double = Op.Args("LON1").GetNumber(-180)
            Dim Lon2 As Double = Op.Args("LON2").GetNumber(180)
            Dim Lat2 As Double = Op.Args("LAT2").GetNumber(90)
            Dim Lat1 As Double = Op.Args("LAT1").GetNumber(-90)
            ' Clamping keeps the box inside longitude -180..180 and latitude -90..90; for example,
            ' LON1=-200 becomes -180.
            If Lon1 < -180 Then Lon1 = -180
            If Lon2 > 180 Then Lon2 = 180
            If Lat2 > 90 Then Lat2 = 90
            If Lat1 < -90 Then Lat1 = -90

            Dim SType As String = Op.Args("TYPE").GetString("OpenStreetMap")
            ' TYPE is matched to TileTypeEnum ignoring case; an unknown name throws and stops the
            ' procedure.
            Dim Type As MyOpenStreetMap.TileTypeEnum = System.Enum.Parse(GetType(MyOpenStreetMap.TileTypeEnum), SType, True)
            ' Corners are passed as west, north, east, south, that is LON1, LAT2, LON2, LAT1, as
            ' the defaults -180, 90, 180, -90 show.
            mCC.OuvreOpenStreetMap(Lon1, Lat2, Lon2, Lat1, Type, False)
        Else
            Dim SType As String = Op.Args("TYPE").GetString("OpenStreetMap")
            Dim Type As MyOpenStreetMap.TileTypeEnum = System.Enum.Parse(GetType(MyOpenStreetMap.TileTypeEnum), SType, True)
            ' Without ISFOND only the tile type is given, and the extent is left to
            ' OuvreOpenStreetMap.
            mCC.OuvreOpenStreetMap(Type, False)
        End If
        ' Requires the call above to have left an active raster; only the first active one
        ' receives the opacity.
        mCC.mCarte.mOpenRaster.GetFirstActiveRaster.Opacite = Opacite

        ' The tile base map has no attribute layer, so IA, IE and the selection are cleared.
        IA = Nothing
        IE = Nothing
        IsSelection = False
        mCC.ClearSelected()
    End Sub

    ''' <summary>
    ''' SUPPRIMERCOUCHE removes the current layer from its collection by NomCouche and clears IA, IE
    ''' and the selection. Only point, polygon, network and circle layers are handled; for any other
    ''' type, such as the base map, nothing is removed and IA is kept.
    ''' </summary>
    Private Sub GestionSUPPRIMERCOUCHE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        End If

        If Op.IsInit AndAlso Not IA Is Nothing Then
            ' Each case removes from the collection matching the layer's type, so the name is only
            ' looked up among layers of that kind.
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Point
                    mCC.mCarte.mVilles.Remove(IA.NomCouche)
                    IA = Nothing
                    IE = Nothing
                    IsSelection = False
                    mCC.ClearSelected()
                Case Fonctions.TypeDeParent.Polygone
                    mCC.mCarte.mPolygones.Remove(IA.NomCouche)
                    IA = Nothing
                    IE = Nothing
                    IsSelection = False
                    mCC.ClearSelected()
                Case Fonctions.TypeDeParent.Reseau
                    mCC.mCarte.mReseaux.Remove(IA.NomCouche)
                    IA = Nothing
                    IE = Nothing
                    IsSelection = False
                    mCC.ClearSelected()
                Case Fonctions.TypeDeParent.Cercle
                    mCC.mCarte.mCercles.Remove(IA.NomCouche)
                    IA = Nothing
                    IE = Nothing
                    IsSelection = False
                    mCC.ClearSelected()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' EFFACERANALYSE clears the analysis values of the whole current layer and is refused in
    ''' selection mode. Without a current layer the option does nothing.
    ''' </summary>
    Private Sub GestionEFFACERANALYSE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer d'analyse.", Op)
        End If

        If Op.IsInit AndAlso Not IA Is Nothing Then
            If Not IsSelection Then
                IA.ClearValeurs(False)
            Else
                Throw New MyErreurException("vous ne pouvez pas supprimer d'analyse sur une selection.", Op)
            End If
        End If
    End Sub

    ''' <summary>
    ''' NOREDRAW turns off the redraw that SetProcOptions performs after errors and at the end; no
    ''' option handled here turns it back on.
    ''' </summary>
    Private Sub GestionNOREDRAW(ByVal Op As MyOption)
        If Op.IsInit Then
            IsRedessine = False
        End If
    End Sub

#End Region

#Region "Gestion des sélections"

    ''' <summary>
    ''' SELECT makes current the layer named by CARTE, POLYGONE, RESEAU, POINT, FLUX or CERCLE, or
    ''' the whole map when none is given. It binds the layer's data, leaves selection mode, and with
    ''' ACTIVER activates the layer.
    ''' </summary>
    Private Sub GestionSELECT(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        End If

        ' IA is overwritten even when the lookup fails, so an unknown name leaves no current layer
        ' while IE keeps its old value.
        IA = GetIAttributable(Op)
        If Not IA Is Nothing Then
            IE = IA
            ' DataBind runs before the attribute table is closed below, and the selection is
            ' dropped because its IDs belonged to the previous layer.
            IA.DataBind(False)
            IsSelection = False
            mCC.ClearSelected()
            If Not IA.TableSELRAZO Is Nothing Then
                IA.TableSELRAZO.CloseTable()
            End If
            If Op.Args("ACTIVER").IsInit Then
                'affichage de la légende
                IA.ActiverCouche()
            End If
        End If
    End Sub

    ''' <summary>
    ''' REDRAW with CALQUES only recomposes the final bitmap from the existing layers. Otherwise the
    ''' layer found by GetIAttributable is redrawn first, then the composite.
    ''' </summary>
    Private Sub GestionREDRAW(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas redessiner de couche.", Op)
        End If

        If Op.Args("CALQUES").IsInit Then
            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        Else
            ' Like SELECT, this makes the named layer current, but IE and the selection are left
            ' unchanged.
            IA = GetIAttributable(Op)
            If Not IA Is Nothing Then
                IA.Redraw()
                mCC.mCarte.RedrawBMPFinal()
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' SETID makes VAR the key variable of the current layer, which JOINTUREFICHIER then uses as
    ''' its join key. The variable must exist in the attribute table and have no duplicate values.
    ''' The option is refused without a layer or in selection mode, and does nothing when the layer
    ''' has no attribute table.
    ''' </summary>
    Private Sub GestionSETID(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'identifiant.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Vous devez d'abord sélectionner une couche, vous ne pouvez pas définir d'identifiant.", Op)
        End If

        If IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir d'identifiant sur une sélection.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim VarNom As String
                If Op.Args("VAR").IsInit Then
                    VarNom = Op.Args("VAR").GetString("")
                Else
                    Throw New MyErreurException("L'option SETID requiert la définition d'une variable avec l'argument VAR.", Op)
                End If
                If Not IA.TableSELRAZO Is Nothing Then

                    Dim oVariables As MyVariables = IA.TableSELRAZO.VariablesAttributs
                    ' Variables are looked up in upper case, so VAR is case-insensitive here,
                    ' while SetIDVar receives the name as typed.
                    If oVariables.VariableExiste(VarNom.ToUpper) Then
                        ' IsIDVar is given the table file and the variable's index and decides
                        ' uniqueness. A variable with duplicates cannot be a key, and that is an
                        ' ERREUR.
                        If MyFichier.IsIDVar(IA.TableSELRAZO.Fichier, oVariables.IndiceVariable(VarNom.ToUpper)) Then
                            IA.SetIDVar(VarNom)
                        Else
                            Throw New MyErreurException("La variable " + VarNom + " ne peut pas être définie comme identifiant car elle possède des doublons", Op)
                        End If
                    Else
                        Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table " + IA.TableSELRAZO.Fichier, Op)
                    End If
                End If
            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch ex As Exception
                ' Unexpected failures become an InvalidCastException with an ERREUR prefix, which
                ' SetProcOptions wraps again and which stops the procedure.
                Throw New InvalidCastException("ERREUR:" + vbTab + "Mauvaise valeurs pour les arguments de l'option SETID, " + vbCrLf + ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Jointure avec une table externe"

    ''' <summary>
    ''' JOINTUREFICHIER. Left join of an external .selrazo table onto the current layer's key: every row
    ''' of the layer is kept, and the external variables are added. It needs a current layer outside
    ''' selection mode, an attribute table, a key set by SETID (IDIndex &gt;= 0), and a VARID that
    ''' exists in the external table with no duplicates.
    ''' </summary>
    Private Sub GestionJOINTUREFICHIER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas joindre de fichier.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Vous devez d'abord sélectionner une couche pour effectuer une jointure.", Op)
        End If

        If IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas faire de jointure sur une sélection.", Op)
        End If

        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table .selrazo n'est associée au fond de carte." + vbCr + vbLf + _
            "ERREUR:" + vbTab + "Vous devez enregistrer le fond de carte et le réouvrir", Op)
        End If
        If IA.IDIndex < 0 Then
            Throw New MyErreurException("Aucune clé n'est définie", Op)
        End If
        Dim FICHIER As MyArg = Op.Args("FICHIER")
        Dim path As String
        If FICHIER.IsInit Then
            ' The external file is resolved with the selrazo extension and must exist before
            ' anything is read from it.
            path = Config.Fonctions.RenvoiFichier(FICHIER.GetString(""), "selrazo")
            If Not IO.File.Exists(path) Then
                Throw New MyErreurException("La table Cynorel " + FICHIER.GetString("") + " n'existe pas", Op)
            End If
        End If

        'Identifiant de jointure
        Dim NumIDexterne As String
        ' VARID names the key column of the external table; it is compared in upper case below.
        If Op.Args("VARID").IsInit Then
            NumIDexterne = Op.Args("VARID").GetString("")
        Else
            Throw New MyErreurException("Vous devez définir une clé de jointure (VARID) pour la table " + FICHIER.GetString(""), Op)
        End If

        'Ajout de variables dans la table des attributs
        'chargement de la table externe
        Dim T As New MyTable
        ' The external table is attached to T through Fichier before its variable list is checked.
        T.Fichier = path
        'vérification de l'existence de la variable ID

        If Not T.VariablesAttributs.VariableExiste(NumIDexterne.ToUpper) Then
            Throw New MyErreurException("La variable " + NumIDexterne + " n'appartient pas à la table " + FICHIER.GetString(""), Op)
        End If
        'si ce n'est pas un identifiant on envoit une erreur.
        If MyFichier.IsIDVar(path, T.VariablesAttributs.IndiceVariable(NumIDexterne.ToUpper)) Then
            ' The layer's key column name is taken from its IDIndex before both tables are closed.
            Dim ChampID As String = IA.TableSELRAZO.mVariables(IA.IDIndex).Nom
            'fermeture des deux tables

            IA.TableSELRAZO.CloseTable()
            ' Both tables are closed before JointureGaucheID works on them.
            T.CloseTable()

            'Jointure des deux tables
            'sur les champs id des deux tables
            'on jointure par rapport à la table principale
            'donc on ajoute les champs de la table externe

            MyFichier.SetHandle(mCC)
            ' The join runs between SetHandle and RemoveHandle, both given the control; the
            ' layer's key and the external key are passed in that order.
            MyFichier.JointureGaucheID(IA, T, ChampID, NumIDexterne.ToUpper, True)
            MyFichier.RemoveHandle(mCC)
            'On réinitialise la table des attributs
            IA.TableSELRAZO.Fichier = IA.TableSELRAZO.Fichier
            'On réinitialise les variables attributs
            IA.Variables.Dispose()
            ' After the join, the table is reassigned to its own file name, then the layer's
            ' Variables are disposed and refilled from the table's variables. Later options that
            ' read IA.Variables, such as AFFECTERVALEUR, then work on that refreshed list.
            IA.Variables.AddImport(IA.TableSELRAZO.VariablesAttributs)
        Else
            Throw New MyErreurException("La table " + FICHIER.GetString("") + " possède des doublons pour la variable " + NumIDexterne, Op)
        End If
    End Sub

#End Region

#Region "Analyse Statistique"

    ''' <summary>
    ''' SCHEMACOULEURS with LISTE publishes the names of the available colour schemes as a %Let
    ''' macro variable (default name LISTESCHEMAS) and needs no map. Otherwise it opens the scheme
    ''' named by SCHEMA on the current layer, reversed with INVERSE. An unknown name falls back to
    ''' DEFAUT with a warning.
    ''' </summary>
    Private Sub GestionSCHEMACOULEURS(ByVal Op As MyOption)
        If Op.Args("LISTE").IsInit Then
            Dim NomVar As String = Op.Args("LISTE").GetString("LISTESCHEMAS")
            Dim AList As ArrayList = MySchemaCouleurs.GetListe(False)
            Dim Liste As String = ""
            Dim iLoop As Integer
            ' Comma join without a trailing comma, as in LISTECOUCHES; an empty catalogue sets no
            ' variable.
            If AList.Count > 0 Then
                For iLoop = 0 To AList.Count - 2
                    Liste += AList(iLoop) + ","
                Next
                Liste += AList(AList.Count - 1)
            End If
            If Not Liste = "" Then
                Dim Compile As String = "%Let " + NomVar + " = " + Liste + " ;"
                onCompile(Compile, False, True)
            End If
        Else
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
            End If

            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If

            If IsSelection Then
                Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
            End If

            ' Acts only when the layer already has Intervals; without them the option does nothing
            ' and logs nothing.
            If Not IA.Intervals Is Nothing Then
                If Op.Args("SCHEMA").IsInit Then
                    Dim sName As String = Op.Args("SCHEMA").GetString("")
                    If MySchemaCouleurs.NomExist(sName) = False Then
                        onInfoLogATTENTION("Le schéma de couleur " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        sName = "DEFAUT"
                    End If
                    ' The cast requires the current layer to implement IDiscretisable. Otherwise
                    ' the InvalidCastException reaches SetProcOptions and stops the procedure.
                    CType(IA, IDiscretisable).OuvreSchemaCouleur(sName, False, Op.Args("INVERSE").IsInit)
                Else
                    ' A missing SCHEMA is only a warning.
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SCHEMAPUCES follows the same flow as SCHEMACOULEURS but for symbol schemes, through
    ''' MySchemaPuces and OuvreSchemaPuce, including the LISTE mode and the DEFAUT fallback.
    ''' </summary>
    Private Sub GestionSCHEMAPUCES(ByVal Op As MyOption)
        If Op.Args("LISTE").IsInit Then
            Dim NomVar As String = Op.Args("LISTE").GetString("LISTESCHEMAS")
            Dim AList As ArrayList = MySchemaPuces.GetListe(False)
            Dim Liste As String = ""
            Dim iLoop As Integer
            If AList.Count > 0 Then
                For iLoop = 0 To AList.Count - 2
                    Liste += AList(iLoop) + ","
                Next
                Liste += AList(AList.Count - 1)
            End If
            If Not Liste = "" Then
                Dim Compile As String = "%Let " + NomVar + " = " + Liste + " ;"
                onCompile(Compile, False, True)
            End If
        Else
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
            End If

            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If

            If IsSelection Then
                Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
            End If
            ' Symbol schemes are also opened only when Intervals already exist on the layer.
            If Not IA.Intervals Is Nothing Then
                If Op.Args("SCHEMA").IsInit Then
                    Dim sName As String = Op.Args("SCHEMA").GetString("")
                    If MySchemaPuces.NomExist(sName) = False Then
                        onInfoLogATTENTION("Le schéma de symboles " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        sName = "DEFAUT"
                    End If
                    CType(IA, IDiscretisable).OuvreSchemaPuce(sName, False, Op.Args("INVERSE").IsInit)
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SETVARANALYSE makes VAR the analysis variable of the current layer through SetValeurVar. It
    ''' then opens a colour scheme (SCHEMACOULEURS) and a symbol scheme (SCHEMAPUCES) when given,
    ''' each falling back to DEFAUT. It is refused without a layer, in selection mode or without an
    ''' attribute table; a missing or unknown VAR is only a warning.
    ''' </summary>
    Private Sub GestionSETVARANALYSE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If

        If IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir de variable d'analyse sur une sélection.", Op)
        End If

        'définition du nom de la variable
        Dim VarNom As String
        If Op.Args("VAR").IsInit Then
            VarNom = Op.Args("VAR").GetString("")
        Else
            ' VarNom stays unassigned only on this path, which throws, so the code below always
            ' has a name.
            Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
        End If

        'passage en mode analyse
        'sinon ça ne définit pas de variable des attributs de données
        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        End If
        ' Looked up in upper case against the attribute table's variables, so VAR=pop and VAR=POP
        ' name the same variable.
        Dim v As MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(VarNom.ToUpper)
        If Not v Is Nothing Then
            ' The variable is set before the schemes are opened, so the schemes follow the new
            ' variable.
            IA.SetValeurVar(VarNom.ToUpper, False, False)
            ' Both scheme arguments share the single INVERSE flag.
            If Op.Args("SCHEMACOULEURS").IsInit Then
                Dim sName As String = Op.Args("SCHEMACOULEURS").GetString("")
                If MySchemaCouleurs.NomExist(sName) = False Then
                    onInfoLogATTENTION("Le schéma de couleurs " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    sName = "DEFAUT"
                End If
                CType(IA, IDiscretisable).OuvreSchemaCouleur(sName, False, Op.Args("INVERSE").IsInit)
            End If
            'Variables supplémentaires
            If Op.Args("SCHEMAPUCES").IsInit Then
                Dim sName As String = Op.Args("SCHEMAPUCES").GetString("")
                If MySchemaPuces.NomExist(sName) = False Then
                    onInfoLogATTENTION("Le schéma de symboles " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    sName = "DEFAUT"
                End If
                CType(IA, IDiscretisable).OuvreSchemaPuce(sName, False, Op.Args("INVERSE").IsInit)
            End If
        Else
            Throw New MyAttentionException("La variable " + VarNom + " n'existe pas dans la table " + IA.TableSELRAZO.Fichier, Op)
        End If
    End Sub

    ''' <summary>
    ''' SETVARCATEGORIE follows the same flow as SETVARANALYSE, but declares VAR as a categorical
    ''' variable through SetCategorieVar before the optional colour and symbol schemes.
    ''' </summary>
    Private Sub GestionSETVARCATEGORIE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable catégorielle.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If

        If IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir de variable catégorielle sur une sélection.", Op)
        End If

        'définition du nom de la variable
        Dim VarNom As String
        If Op.Args("VAR").IsInit Then
            VarNom = Op.Args("VAR").GetString("")
        Else
            Throw New MyAttentionException("L'option SETVARCATEGORIE requiert la définition d'une variable avec l'argument VAR.", Op)
        End If

        'passage en mode analyse
        'sinon ça ne définit pas de variable des attributs de données
        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        End If
        Dim v As MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(VarNom.ToUpper)
        If Not v Is Nothing Then
            ' Upper-case name and the same two False flags as SetValeurVar; the schemes follow, so
            ' they apply after the variable change.
            IA.SetCategorieVar(VarNom.ToUpper, False, False)
            If Op.Args("SCHEMACOULEURS").IsInit Then
                Dim sName As String = Op.Args("SCHEMACOULEURS").GetString("")
                If MySchemaCouleurs.NomExist(sName) = False Then
                    onInfoLogATTENTION("Le schéma de couleurs " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    sName = "DEFAUT"
                End If
                CType(IA, IDiscretisable).OuvreSchemaCouleur(sName, False, Op.Args("INVERSE").IsInit)
            End If
            'Variables supplémentaires
            If Op.Args("SCHEMAPUCES").IsInit Then
                Dim sName As String = Op.Args("SCHEMAPUCES").GetString("")
                If MySchemaPuces.NomExist(sName) = False Then
                    onInfoLogATTENTION("Le schéma de symboles " + sName + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    sName = "DEFAUT"
                End If
                CType(IA, IDiscretisable).OuvreSchemaPuce(sName, False, Op.Args("INVERSE").IsInit)
            End If
        Else
            Throw New MyAttentionException("La variable " + VarNom + " n'existe pas dans la table " + IA.TableSELRAZO.Fichier, Op)
        End If
    End Sub

    ''' <summary>
    ''' SETRAYONCERCLES sets circle radii on a circle layer. VAR takes them from a variable, for the
    ''' whole layer only. RAYON gives a fixed radius in metres (default 10000), applied to each
    ''' selected circle or to the whole layer. With neither argument, only a warning is logged.
    ''' </summary>
    Private Sub GestionSETRAYONCERCLES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de rayon pour les cercles.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If

        ' Checked before anything else, so that the casts to MyCercles and MyCercle below are
        ' valid.
        If IA.TypeParent <> Fonctions.TypeDeParent.Cercle Then
            Throw New MyErreurException("L'option SETRAYONCERCLES ne peut s'appliquer qu'à une couche de cercles.", Op)
        End If

        'définition du nom de la variable
        If Op.Args("VAR").IsInit Then
            Dim VarNom As String = Op.Args("VAR").GetString("")

            ' Selection mode is refused only for the variable form; the fixed radius supports it.
            If IsSelection Then
                Throw New MyErreurException("Vous ne pouvez pas définir de variable rayon sur une sélection.", Op)
            End If

            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If
            Dim v As MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(VarNom.ToUpper)
            If Not v Is Nothing Then

                Dim c As MyCercles = IA
                ' The radius source is stored as the variable's column index, not its name.
                Dim NumVar As Integer = IA.TableSELRAZO.VariablesAttributs.IndiceVariable(VarNom.ToUpper)
                c.SetVarRayonIndex(NumVar)
            Else
                Throw New MyAttentionException("La variable " + VarNom + " n'existe pas dans la table " + IA.TableSELRAZO.Fichier, Op)
            End If

        ElseIf Op.Args("RAYON").IsInit Then

            ' The value is a radius in metres, so RAYON=500 gives circles of 500 m.
            Dim RayonMetre As Double = Op.Args("RAYON").GetNumber(10000)
            If IsSelection Then
                ' Each selected ID indexes a circle of the current layer, whose collection is
                ' looked up again by NomCouche.
                For i As Integer = 0 To ArrayIndexSelection.Count - 1
                    'affectation des valeurs
                    Dim c As MyCercle = mCC.mCarte.mCercles(IA.NomCouche)(ArrayIndexSelection(i))
                    c.SetRayon(RayonMetre)
                Next
            Else
                ' For the whole layer, the layer-level SetRayon is used instead of a loop over its
                ' circles.
                Dim c As MyCercles = IA
                c.SetRayon(RayonMetre)
            End If
        Else
            Throw New MyAttentionException("L'option SETRAYONCERCLES requiert la définition d'une variable avec l'argument VAR.", Op)
        End If
    End Sub

#End Region

#Region "Etiquettes"

    ''' <summary>
    ''' SETETIQUETTES with CLEAR detaches labels from their objects, either all of them or the one
    ''' named by ID. Otherwise it finds or creates a label for the label layer IE and sets its text,
    ''' filter and position from the option. Those settings then go to the label items of the
    ''' selected objects or of every object of the layer. Non-ERREUR failures only log a warning.
    ''' </summary>
    Private Sub GestionSETETIQUETTES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'étiquettes.", Op)
        End If

        If Op.IsInit Then
            Try
                ' CLEAR without ID empties the whole label collection of the map. With ID, only
                ' that label's link to its parent object is removed, and the label stays in
                ' mEtiquettes.
                If Op.Args("CLEAR").IsInit Then
                    'Suppression des étiquettes
                    If Not Op.Args("ID").IsInit Then
                        'suppression de toutes les étiquettes
                        'd'abord détruire tous les ItemEtiquettes et retirer les liens avec les étiquettes
                        Dim a As New List(Of MyEtiquette)
                        ' Labels are copied into a list before any link is removed, so the
                        ' dictionary enumeration is finished before objects are modified. The
                        ' collection itself is cleared only afterwards.
                        Dim e As IDictionaryEnumerator = mCC.mCarte.mEtiquettes.GetEnumerator
                        Dim de As DictionaryEntry
                        Dim et As MyEtiquette

                        Do While e.MoveNext
                            de = e.Current
                            a.Add(de.Value)
                        Loop
                        ' Labels without a ParentObjet have no link to remove and are dropped only
                        ' by the Clear below.
                        For Each et In a
                            If Not et.ParentObjet Is Nothing Then
                                et.ParentObjet.RemoveEtiquettes(et.mNom)
                            End If
                        Next

                        'ensuite détruire les étiquettes
                        mCC.mCarte.mEtiquettes.Clear()
                    Else
                        'suppression de l'étiquette
                        Dim et As MyEtiquette
                        ' An unknown ID is ignored without a message.
                        If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString("")) Then
                            et = mCC.mCarte.mEtiquettes.Item(Op.Args("ID").GetString(""))
                            'supression du lien
                            If Not et.ParentObjet Is Nothing Then
                                et.ParentObjet.RemoveEtiquettes(et.mNom)
                            End If
                        End If
                    End If
                Else
                    'Ajout d'une étiquette

                    If IE Is Nothing Then
                        Throw New MyErreurException("Aucune couche n'est définie pour y associer des étiquettes.", Op)
                    End If
                    ' e1 stays Nothing unless ID is given; the checks below then create a label.
                    Dim e1 As Couches.IEtiquettes
                    'Création
                    'A. On créé une nouvelle étiquette si elle n'existe pas
                    If Op.Args("ID").IsInit Then
                        'création de l'étiquette si l'ID existe
                        If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString("")) Then
                            ' An existing label with this ID is reused. If it belongs to another
                            ' parent than IE, it is replaced below by a fresh label under a new
                            ' free ID, and the given ID then no longer names the label being
                            ' edited.
                            e1 = mCC.mCarte.mEtiquettes.Item(Op.Args("ID").GetString(""))
                        Else
                            'On ajoute l'étiquette dans la collection
                            e1 = MyEtiquettes.GetNewEtiquettes(IE)
                            e1.ID = Op.Args("ID").GetString("")
                            mCC.mCarte.mEtiquettes.Add(Op.Args("ID").GetString(""), e1)
                        End If
                    End If

                    ' Without ID, a new label always gets a free ID from the collection.
                    If e1 Is Nothing Then
                        'On crée une nouvelle étiquette
                        e1 = MyEtiquettes.GetNewEtiquettes(IE)
                        e1.ID = mCC.mCarte.mEtiquettes.GetFreeID
                        mCC.mCarte.mEtiquettes.Add(e1.ID, e1)
                    ElseIf Not e1.ParentObjet Is IE Then
                        'On crée une nouvelle étiquette
                        e1 = MyEtiquettes.GetNewEtiquettes(IE)
                        e1.ID = mCC.mCarte.mEtiquettes.GetFreeID
                        mCC.mCarte.mEtiquettes.Add(e1.ID, e1)
                    End If
                    'On redéfinit l'étiquette
                    e1.T = MyTexte.GetTexteFromOption(Op, e1.T)
                    ' FILTRE defaults to an empty string and is rewritten on each call, so
                    ' omitting FILTRE clears a former filter.
                    e1.Filtre = Op.Args("FILTRE").GetString("")
                    ' The position defaults to 0,0 on the label itself; items are moved only when
                    ' one of the two position arguments is present.
                    e1.PositionRelative = New Point(Op.Args("POSITIONX").GetInteger(0), Op.Args("POSITIONY").GetInteger(0))
                    '+ ou - (notamment Carte) des difficultés de gestion pour les étiquettes agissant sur ItemEtiquette
                    Dim BoolSuppr As Boolean = (Op.Args("POSITIONX").IsInit Or Op.Args("POSITIONY").IsInit)
                    'B. On applique cette étiquette aux objets concernés
                    If IsSelection Then
                        ' Per-object labels are reached through each selected object's own
                        ' mEtiquettes under e1.ID. A Flux layer has no case here and is left
                        ' unchanged.
                        Select Case IA.TypeParent
                            Case Fonctions.TypeDeParent.Carte

                                Dim i As Integer
                                Dim c As Couches.IEtiquettes
                                For i = 0 To ArrayIndexSelection.Count - 1
                                    ' Base-map objects are addressed by their position in the map
                                    ' file, hence ObjetByPositionDansFichier; the other types
                                    ' index their layer collection directly.
                                    c = mCC.mCarte.ObjetByPositionDansFichier(ArrayIndexSelection(i)).mEtiquettes.Item(e1.ID)
                                    c.T.Nom = e1.T.Nom
                                    c.T.GetProprietesFrom(e1.T, True)
                                    If BoolSuppr Then c.PositionRelative = e1.PositionRelative
                                Next
                            Case Fonctions.TypeDeParent.Point
                                Dim i As Integer
                                Dim c As MyEtiquette
                                For i = 0 To ArrayIndexSelection.Count - 1
                                    c = CType(mCC.mCarte.mVilles(IA.NomCouche).Item(ArrayIndexSelection(i)).mEtiquettes.Item(e1.ID), MyEtiquette)
                                    c.T.Nom = e1.T.Nom
                                    c.T.GetProprietesFrom(e1.T, True)
                                    If BoolSuppr Then c.PositionRelative = e1.PositionRelative
                                Next
                            Case Fonctions.TypeDeParent.Cercle
                                Dim i As Integer
                                Dim c As MyEtiquette
                                For i = 0 To ArrayIndexSelection.Count - 1
                                    c = CType(mCC.mCarte.mCercles(IA.NomCouche).Item(ArrayIndexSelection(i)).mEtiquettes.Item(e1.ID), MyEtiquette)
                                    c.T.Nom = e1.T.Nom
                                    c.T.GetProprietesFrom(e1.T, True)
                                    If BoolSuppr Then c.PositionRelative = e1.PositionRelative
                                Next
                            Case Fonctions.TypeDeParent.Reseau
                                Dim i As Integer
                                Dim c As MyEtiquette
                                For i = 0 To ArrayIndexSelection.Count - 1
                                    c = CType(mCC.mCarte.mReseaux(IA.NomCouche).Item(ArrayIndexSelection(i)).mEtiquettes.Item(e1.ID), MyEtiquette)
                                    c.T.Nom = e1.T.Nom
                                    c.T.GetProprietesFrom(e1.T, True)
                                    If BoolSuppr Then c.PositionRelative = e1.PositionRelative
                                Next
                            Case Fonctions.TypeDeParent.Polygone
                                Dim i As Integer
                                Dim c As MyEtiquette
                                For i = 0 To ArrayIndexSelection.Count - 1
                                    c = CType(mCC.mCarte.mPolygones(IA.NomCouche).Item(ArrayIndexSelection(i)).mEtiquettes.Item(e1.ID), MyEtiquette)
                                    c.T.Nom = e1.T.Nom
                                    c.T.GetProprietesFrom(e1.T, True)
                                    If BoolSuppr Then c.PositionRelative = e1.PositionRelative
                                Next
                        End Select
                    Else
                        ' For the whole layer, the layer copies the label's properties to all its
                        ' items. Positions are then forced on each item only when a position
                        ' argument was given.
                        IE.ChangeProprietesItemsEtiquettes(e1.ID)
                        If BoolSuppr Then
                            'utile au point pour obtenir toutes les étiquettes
                            Dim i As Integer
                            ' CountEtiquette bounds the loop, and ItemEtiquette(e1.ID, i) gives
                            ' the label item of object i; a layer of 3 points updates items 0, 1
                            ' and 2.
                            For i = 0 To IE.CountEtiquette - 1
                                IE.ItemEtiquette(e1.ID, i).PositionRelative = e1.PositionRelative
                            Next
                        End If
                    End If
                End If
            Catch errExp As MyErreurException
                Throw errExp
            Catch exp As Exception
                ' Any other failure is logged as ATTENTION and the run continues, keeping whatever
                ' was applied before it.
                onInfoLog("ATTENTION:" + vbTab + "Mauvaise valeurs pour les arguments de l'option SETETIQUETTES, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Analyse Graphique"

    ''' <summary>
    ''' BACKGROUND builds a fill from the option and applies it to the current layer. In selection
    ''' mode each selected object copies the fill's properties into its own background. Otherwise
    ''' the fill becomes the layer's background and is pushed to its items. Point layers use the
    ''' background of their symbol; network and flow layers are left unchanged.
    ''' </summary>
    Private Sub GestionBACKGROUND(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                ' The new object serves as base for GetBackFromOption, so unset arguments take the
                ' values of a fresh fill, not those of the layer's current one.
                Dim b As New MyBackPathInterieur
                b = MyBackPathInterieur.GetBackFromOption(Op, b)
                'Remplissage des caractéristiques de l'arrière plan
                If IsSelection Then
                    'Cas d'une selection d'objets
                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                ' Selected base-map objects are found by their position in the map
                                ' file.
                                mCC.mCarte.ObjetByPositionDansFichier(ArrayIndexSelection(i)).mBack.Back.GetProprietesFromBackground(b)
                            Next
                        Case Fonctions.TypeDeParent.Point
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                ' For points, the fill belongs to the symbol of each selected
                                ' point.
                                mCC.mCarte.mVilles(IA.NomCouche).Item(ArrayIndexSelection(i)).Puce.mPuce.mBack.Back.GetProprietesFromBackground(b)
                            Next

                        Case Fonctions.TypeDeParent.Cercle
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.mCercles.Item(IA.NomCouche).Item(ArrayIndexSelection(i)).mBack.Back.GetProprietesFromBackground(b)
                            Next

                        Case Fonctions.TypeDeParent.Reseau

                        Case Fonctions.TypeDeParent.Polygone
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.mPolygones.Item(IA.NomCouche).Item(ArrayIndexSelection(i)).mBack.Back.GetProprietesFromBackground(b)
                            Next


                        Case Fonctions.TypeDeParent.Flux
                            'pour l'instant on ne fait rien

                    End Select
                Else
                    'Cas d'une couche vierge
                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            ' For the whole layer, the same fill object is assigned, then
                            ' ChangeProprietesItemsInterieur pushes it to the items.
                            mCC.mCarte.mBack.Back = b
                            mCC.mCarte.ChangeProprietesItemsInterieur()
                        Case Fonctions.TypeDeParent.Point
                            mCC.mCarte.mVilles(IA.NomCouche).Puce.mPuce.mBack.Back = b
                            mCC.mCarte.mVilles(IA.NomCouche).ChangeProprietesItemsInterieur()
                        Case Fonctions.TypeDeParent.Cercle
                            mCC.mCarte.mCercles.Item(IA.NomCouche).mBack.Back = b
                            mCC.mCarte.mCercles.Item(IA.NomCouche).ChangeProprietesItemsInterieur()
                        Case Fonctions.TypeDeParent.Reseau
                        Case Fonctions.TypeDeParent.Polygone
                            mCC.mCarte.mPolygones.Item(IA.NomCouche).mBack.Back = b
                            mCC.mCarte.mPolygones.Item(IA.NomCouche).ChangeProprietesItemsInterieur()
                        Case Fonctions.TypeDeParent.Flux
                            'pour l'instant on ne fait rien
                    End Select
                End If

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                ' Failures other than ERREUR and ATTENTION are logged, and the layer keeps
                ' whatever was applied before the failure.
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option BACKGROUND, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' BORDER has the same structure as BACKGROUND, but for outlines built by GetBordFromOption.
    ''' Network layers use their Trait in both modes, and flow layers are left unchanged.
    ''' </summary>
    Private Sub GestionBORDER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim b As New MyBordReseau
                b = MyBordReseau.GetBordFromOption(Op, b)
                'Remplissage des caractéristiques de l'arrière plan
                If IsSelection Then
                    'Cas d'une selection d'objets
                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.ObjetByPositionDansFichier(ArrayIndexSelection(i)).mBack.Bord.GetProprietesFromBord(b)
                            Next
                        Case Fonctions.TypeDeParent.Point

                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.mVilles(IA.NomCouche).Item(ArrayIndexSelection(i)).Puce.mPuce.mBack.Bord.GetProprietesFromBord(b)
                            Next
                        Case Fonctions.TypeDeParent.Reseau
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                ' For networks, the outline is the line style Trait itself.
                                mCC.mCarte.mReseaux.Item(IA.NomCouche).Item(ArrayIndexSelection(i)).Trait.GetProprietesFromBord(b)
                            Next

                        Case Fonctions.TypeDeParent.Polygone
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.mPolygones.Item(IA.NomCouche).Item(ArrayIndexSelection(i)).mBack.Bord.GetProprietesFromBord(b)
                            Next
                        Case Fonctions.TypeDeParent.Cercle
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                mCC.mCarte.mCercles.Item(IA.NomCouche).Item(ArrayIndexSelection(i)).mBack.Bord.GetProprietesFromBord(b)
                            Next

                        Case Fonctions.TypeDeParent.Flux
                            'pour l'instant on ne fait rien


                    End Select
                Else
                    'Cas d'une couche vierge

                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            mCC.mCarte.mBack.Bord = b
                            mCC.mCarte.ChangeProprietesItemsBordures()
                        Case Fonctions.TypeDeParent.Point
                            mCC.mCarte.mVilles(IA.NomCouche).Puce.mPuce.mBack.Bord = b

                            mCC.mCarte.mVilles(IA.NomCouche).ChangeProprietesItemsBordures()
                        Case Fonctions.TypeDeParent.Reseau
                            ' The whole Trait of the network layer is replaced, then pushed to its
                            ' items.
                            mCC.mCarte.mReseaux.Item(IA.NomCouche).Trait = b

                            mCC.mCarte.mReseaux(IA.NomCouche).ChangeProprietesItemsBordures()
                        Case Fonctions.TypeDeParent.Polygone
                            mCC.mCarte.mPolygones.Item(IA.NomCouche).mBack.Bord = b

                            mCC.mCarte.mPolygones(IA.NomCouche).ChangeProprietesItemsBordures()
                        Case Fonctions.TypeDeParent.Cercle
                            mCC.mCarte.mCercles.Item(IA.NomCouche).mBack.Bord = b

                            mCC.mCarte.mCercles(IA.NomCouche).ChangeProprietesItemsBordures()
                        Case Fonctions.TypeDeParent.Flux
                            'pour l'instant on ne fait rien
                    End Select
                End If

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option BORDER, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' WHERE builds the object selection on the current layer and switches selection mode on or
    ''' off. Its sources, in priority order: FROMRETAIN (objects meeting a retained earlier
    ''' selection), SYNTAXE (attribute expression), CENTREX/CENTREY/RAYON (circle in projected
    ''' coordinates), LONGITUDE/LATITUDE/RAYON and the rectangle arguments. CLEARRETAIN and RETAIN
    ''' manage the retained selection around this.
    ''' </summary>
    Private Sub GestionWHERE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table d'attributs n'est affectée à la couche d'objets sélectionnée.", Op)
        End If

        '### Gestion des sélections
        If Op.Args("CLEARRETAIN").IsInit Then
            'Réinitialisation de la sélection retenue
            ArrayIndexSelectionRetained = Nothing
            ' CLEARRETAIN runs first, so CLEARRETAIN with FROMRETAIN in one option finds nothing
            ' retained and falls through to the next source.
            TypeParentRetained = Fonctions.TypeDeParent.Aucun
            NomCoucheRetained = ""
            IsSelectionRetained = False
        End If

        ' FROMRETAIN applies only when a retained selection exists and was non-empty; otherwise
        ' the other sources are tried.
        If Op.Args("FROMRETAIN").IsInit And IsSelectionRetained And Not ArrayIndexSelectionRetained Is Nothing Then
            'Gestion de la sélection issue d'une sélection précédente

            Dim AIA As Base.Divers.IAttributable = mCC.GetIAttributable(TypeParentRetained, NomCoucheRetained)
            ' The retained layer is looked up again by type and name. If it no longer exists,
            ' nothing is selected and the selection mode stays as it was.
            If Not AIA Is Nothing Then
                ' The control's selection is emptied first; matches are added to it and adopted at
                ' the end.
                mCC.ClearSelected()
                Select Case TypeParentRetained
                    Case Fonctions.TypeDeParent.Carte
                        ' For retained base-map objects, their regions are merged into one Region
                        ' that starts empty, and the current layer selects what intersects it.
                        Dim r As New System.Drawing.Region
                        Dim c As MyCarte
                        r.MakeEmpty()
                        For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                            c = mCC.mCarte.Item(ArrayIndexSelectionRetained(i))
                            r.Union(c.GetRegion)
                        Next
                        ' SelectRegion with mIntersection returns the rows of the current layer
                        ' that meet the merged region; they are added to the control's selection.
                        Dim b As Config.Index.MyRowIDArray = IA.SelectRegion(r, Fonctions.mIntersection)
                        mCC.AddIDToSelection(b)
                        r.Dispose()

                    Case Fonctions.TypeDeParent.Polygone
                        Dim r As New System.Drawing.Region
                        Dim P As MyPolygone
                        Dim b As Config.Index.MyRowIDArray
                        Dim Pl As MyPolygones
                        r.MakeEmpty()
                        ' Building regions needs the retained polygons' point data to be open, so
                        ' it is opened on demand.
                        Pl = CType(AIA, MyPolygones)
                        Pl.SetParentCarte(mCC.mCarte)
                        If Not Pl.IsOpenPTS Then
                            Pl.OpenPTS()
                            Pl.OpenPTSItems()
                        End If
                        For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                            P = Pl.ItemByPositionDansFichier(ArrayIndexSelectionRetained(i))
                            r.Union(P.GetRegion)
                        Next
                        ' The point data is closed after the union, before the current layer runs
                        ' its own SelectRegion.
                        If Pl.IsOpenPTS Then
                            Pl.ClosePTS()
                            Pl.ClosePTSItems()
                        End If
                        b = IA.SelectRegion(r, Fonctions.mIntersection)
                        mCC.AddIDToSelection(b)
                        r.Dispose()
                    Case Fonctions.TypeDeParent.Point
                        Dim Pt As MyVille
                        Dim Tripoint As MyTriPoint
                        For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                            ' Each retained point's position is tested against the current layer
                            ' only when that layer is the base map or a polygon layer. For point,
                            ' network, flow or circle layers nothing is added.
                            Pt = CType(AIA.Item(ArrayIndexSelectionRetained(i)), MyVille)
                            Tripoint = Pt.GetPosition
                            Select Case IA.TypeParent
                                Case Fonctions.TypeDeParent.Point, Fonctions.TypeDeParent.Reseau, Fonctions.TypeDeParent.Flux, Fonctions.TypeDeParent.Cercle
                                    'Rien

                                Case Fonctions.TypeDeParent.Carte
                                    Dim ItemQuadList As List(Of IQuadObject)
                                    Dim ObjCarte As MyCarte
                                    ' The quad-tree query narrows the search to candidate objects
                                    ' near the point; an exact path test follows.
                                    ItemQuadList = mCC.mCarte.TreeQuadIndex.Query(Tripoint)
                                    For j As Integer = 0 To ItemQuadList.Count - 1
                                        ObjCarte = mCC.mCarte.Item(ItemQuadList(j).Row)
                                        'renvoit un chemin graphique ramené à l'origine de la carte (0,0)
                                        Dim ItemPath() As GraphicsPath = ObjCarte.GetPath
                                        For k As Integer = 0 To ItemPath.Length - 1
                                            ' A candidate is added once, when one of its paths
                                            ' contains the point and its row is not yet selected;
                                            ' Exit For stops at the first matching path.
                                            If ItemPath(k).IsVisible(Tripoint.ToPointF) AndAlso Not mCC.mSelectedIDs.Contains(ItemQuadList(j).Row) Then
                                                mCC.mSelectedIDs.Add(ItemQuadList(j).Row)
                                                Exit For
                                            End If
                                        Next
                                    Next

                                Case Fonctions.TypeDeParent.Polygone
                                    Dim ItemQuadList As List(Of IQuadObject)
                                    ' Same test for a polygon layer, using that layer's own
                                    ' quad-tree and items.
                                    ItemQuadList = CType(IA, MyPolygones).TreeQuadIndex.Query(Tripoint)
                                    Dim ObjCarte As MyPolygone
                                    For j As Integer = 0 To ItemQuadList.Count - 1
                                        ObjCarte = CType(IA, MyPolygones).Item(ItemQuadList(j).Row)
                                        'renvoit un chemin graphique ramené à l'origine de la carte (0,0)
                                        Dim ItemPath() As GraphicsPath = ObjCarte.GetPath
                                        For k As Integer = 0 To ItemPath.Length - 1
                                            If ItemPath(k).IsVisible(Tripoint.ToPointF) AndAlso Not mCC.mSelectedIDs.Contains(ItemQuadList(j).Row) Then
                                                mCC.mSelectedIDs.Add(ItemQuadList(j).Row)
                                                Exit For
                                            End If
                                        Next
                                    Next
                            End Select
                        Next
                End Select
                ' Whatever the retained type, the result is the control's selection; an empty one
                ' ends selection mode with a warning.
                ArrayIndexSelection = mCC.mSelectedIDs
                If ArrayIndexSelection.Count > 0 Then
                    IsSelection = True
                Else
                    IsSelection = False
                    onInfoLogATTENTION("Aucune observation n'a été retournée par la FROMRETAIN de la clause WHERE.")
                End If
            End If

        ElseIf Op.Args("SYNTAXE").IsInit Then
            'Gestion de la sélection par syntaxe
            If Op.Args("SYNTAXE").GetString("") <> "" Then
                Try
                    ' The layer evaluates the expression. The resulting indices are copied one by
                    ' one into a new MyRowIDArray, so the selection does not share the returned
                    ' list.
                    Dim ArraySelect As ArrayList = IA.GetArrayIndexFromSelection(Op.Args("SYNTAXE").GetString(""))
                    ArrayIndexSelection = New Config.Index.MyRowIDArray
                    For i As Integer = 0 To ArraySelect.Count - 1
                        ArrayIndexSelection.Add(ArraySelect(i))
                    Next
                    If ArrayIndexSelection.Count > 0 Then
                        IsSelection = True
                    Else
                        IsSelection = False
                        onInfoLogATTENTION("Aucune observation n'a été retournée par la SYNTAXE de la clause WHERE.")
                    End If
                Catch errExp As MyErreurException
                    Throw errExp
                Catch attExp As MyAttentionException
                    Throw attExp
                Catch ex As Exception
                    ' If the evaluation itself fails, the previous selection state is kept and a
                    ' warning is logged.
                    onInfoLogATTENTION("Mauvaise valeurs pour l'argument SYNTAXE de l'option WHERE, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
                End Try
            End If
        ElseIf Op.Args("CENTREX").IsInit And Op.Args("CENTREY").IsInit And Op.Args("RAYON").IsInit Then
            'Gestion de la sélection par recherche des objets à intersecter avec le rayon de coordonnées
            'coordonnées projetées
            Dim CentreX As Double = Op.Args("CENTREX").GetNumber(0)
            Dim CentreY As Double = Op.Args("CENTREY").GetNumber(0)
            Dim RayonMetre As Double = Op.Args("RAYON").GetNumber(10000)
            ' CreerSelectionCercleReelle fills the control's selection with objects within RAYON
            ' metres of the point given in projected map coordinates.
            mCC.CreerSelectionCercleReelle(CentreX, CentreY, RayonMetre)
            ArrayIndexSelection = mCC.mSelectedIDs
            If ArrayIndexSelection.Count > 0 Then
                IsSelection = True
            Else
                IsSelection = False
                onInfoLogATTENTION("Aucune observation n'a été retournée par la clause WHERE de rayon " + RayonMetre.ToString + " m.")
            End If

        ElseIf Op.Args("LONGITUDE").IsInit And Op.Args("LATITUDE").IsInit And Op.Args("RAYON").IsInit Then
            'Gestion de la sélection par recherche des objets à intersecter avec le rayon de coordonnées
            'coordonnées longitude / latitude
            Dim lng As Double = Op.Args("LONGITUDE").GetNumber(0)
            Dim lat As Double = Op.Args("LATITUDE").GetNumber(0)
            Dim RayonMetre As Double = Op.Args("RAYON").GetNumber(10000)
            ' Same circle search, with the centre given as longitude and latitude.
            mCC.CreerSelectionCercleLngLat(lng, lat, RayonMetre)

            'On crée un symbole à l'adresse utilisée pour qu'il apparaisse à l'écran
            mCC.mAdresses.Add(New MyGeoPosition(lng, lat, RayonMetre))
            ' The marker above is added on every call, whether or not objects are found; the
            ' selection is then adopted as in the projected case.
            ArrayIndexSelection = mCC.mSelectedIDs
            If ArrayIndexSelection.Count > 0 Then
                IsSelection = True
            Else
                IsSelection = False
                onInfoLogATTENTION("Aucune observation n'a été retournée par la clause WHERE de rayon " + RayonMetre.ToString + " m.")
            End If
        ElseIf Op.Args("X").IsInit And Op.Args("Y").IsInit And Op.Args("WIDTH").IsInit And Op.Args("HEIGHT").IsInit Then
            ' This branch adopts the control's current selection list as the WHERE result.
            ArrayIndexSelection = mCC.mSelectedIDs
            If ArrayIndexSelection.Count > 0 Then
                IsSelection = True
            Else
                IsSelection = False
                onInfoLogATTENTION("Aucune observation n'a été retournée par la SYNTAXE de la clause WHERE.")
            End If
        Else
            ' No source matched: only a warning listing the accepted argument sets is logged, and
            ' the selection state is unchanged.
            onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option WHERE, " + vbCrLf + _
                               "ATTENTION:" + vbTab + "vous devez spécifier les arguments" + vbCrLf + _
                               "ATTENTION:" + vbTab + "SYNTAXE ou" + vbCrLf + _
                               "ATTENTION:" + vbTab + "X, Y, WIDTH et HEIGHT ou" + vbCrLf + _
                               "ATTENTION:" + vbTab + "CENTREX, CENTREY et RAYON ou" + vbCrLf + _
                               "ATTENTION:" + vbTab + "LONGITUDE, LATITUDE et RAYON")
        End If

        If Op.Args("RETAIN").IsInit Then
            'Renvoi vers les variables systèmes de la sélection obtenue
            ArrayIndexSelectionRetained = ArrayIndexSelection.Clone
            ' RETAIN stores a clone of the selection, so later WHERE calls leave the retained set
            ' intact, along with the layer type, name and mode that FROMRETAIN needs. For example:
            ' WHERE SYNTAXE with RETAIN on a polygon layer, then SELECT of the base map, then
            ' WHERE FROMRETAIN selects the base-map objects meeting those polygons.
            TypeParentRetained = IA.TypeParent
            NomCoucheRetained = IA.NomCouche
            IsSelectionRetained = IsSelection
        End If
    End Sub

    ''' <summary>
    ''' SAUVER writes the map to FICHIER in each format flagged by the arguments. BMP, JPG, GIF,
    ''' TIFF, PNG, MIR and MIC go through ExportImage.Exporter. MSH saves the current layer, or its
    ''' selection, as a new map and can sort it with SORTBY. Each export logs a NOTE.
    ''' </summary>
    Private Sub GestionSAUVER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de sauvegarde.", Op)
        End If

        If Op.IsInit Then
            ' This redraw happens even when NOREDRAW was given, and only when an image format is
            ' flagged.
            If Op.Args("BMP").IsInit Or Op.Args("JPG").IsInit Or Op.Args("GIF").IsInit Or _
                Op.Args("TIFF").IsInit Or Op.Args("WMF").IsInit Or Op.Args("EMF").IsInit Or _
                Op.Args("SVG").IsInit Or Op.Args("PNG").IsInit Then
                'Redraw nécessaire pour exporter
                mCC.mCarte.ReDraw()
            End If
            ' FICHIER has the form library.name: the part before the first dot picks a folder
            ' through mLibs.Chemin, and the rest is the file name. For example, WORK.CARTE gives
            ' the WORK folder and the name CARTE. FICHIER must contain a dot; without one,
            ' Substring throws and the procedure stops.
            Dim f As String = Op.Args("FICHIER").GetString("")
            Dim F1 As String = f.Substring(0, f.IndexOf("."))
            Dim F2 As String = f.Substring(f.IndexOf(".") + 1)
            ' Extensions and TypesExport are filled in parallel, one entry per flagged format, in
            ' the fixed order BMP, JPG, GIF, TIFF, PNG, WMF, EMF, SVG, MIC, MSH, MIR.
            Dim TypesExport As New ArrayList
            Dim Extensions As New ArrayList
            If Op.Args("BMP").IsInit Then
                Extensions.Add(".BMP")
                TypesExport.Add(ImageFormat.Bmp)
            End If
            If Op.Args("JPG").IsInit Then
                Extensions.Add(".JPG")
                TypesExport.Add(ImageFormat.Jpeg)
            End If
            If Op.Args("GIF").IsInit Then
                Extensions.Add(".GIF")
                TypesExport.Add(ImageFormat.Gif)
            End If
            If Op.Args("TIFF").IsInit Then
                Extensions.Add(".TIFF")
                TypesExport.Add(ImageFormat.Tiff)
            End If
            If Op.Args("PNG").IsInit Then
                Extensions.Add(".PNG")
                TypesExport.Add(ImageFormat.Png)
            End If
            If Op.Args("WMF").IsInit Then
                Extensions.Add(".WMF")
                TypesExport.Add(Nothing)
            End If
            If Op.Args("EMF").IsInit Then
                Extensions.Add(".EMF")
                TypesExport.Add(Nothing)
            End If
            If Op.Args("SVG").IsInit Then
                Extensions.Add(".SVG")
                TypesExport.Add(Nothing)
            End If
            If Op.Args("MIC").IsInit Then
                Extensions.Add(".MIC")
                TypesExport.Add(Nothing)
            End If
            If Op.Args("MSH").IsInit Then
                Extensions.Add(".MSH")
                TypesExport.Add(Nothing)
            End If
            If Op.Args("MIR").IsInit Then
                Extensions.Add(".MIR")
                TypesExport.Add(Nothing)
            End If

            For i As Integer = 0 To Extensions.Count - 1
                Dim Ext, F3, path, Path3 As String
                Ext = CType(Extensions(i), String)

                'Export des images
                path = Config.CONFIG.GENERAL.mLibs.Chemin(F1) + "\"
                ' F3 is the target path with a lower-case extension, for example the WORK folder,
                ' then CARTE.png.
                F3 = path + F2 + Ext.ToLower
                If Ext = ".BMP" Or _
                   Ext = ".JPG" Or _
                   Ext = ".GIF" Or _
                   Ext = ".TIFF" Or _
                   Ext = ".PNG" Or _
                   Ext = ".MIR" Or _
                   Ext = ".MIC" Then
                    ' Exporter gets the full target path with its extension; a False result is
                    ' only a warning, and the loop goes on with the next format.
                    If Not SELRAZO.Carte.Formes.Divers.ExportImage.Exporter(F3, mCC.mCarte) Then
                        onInfoLogATTENTION("Echec de l'exportation vers " + F1 + "." + F2 + Ext)
                    End If
                ElseIf Ext = ".MSH" Then
                    'Export d'une sélection
                    If Not IA Is Nothing Then
                        ' An MSH export in selection mode writes only the selected objects.
                        If IsSelection Then
                            ' When the .msh exists and REPLACE is absent, GetFreeFile finds a free
                            ' name (searched with the selrazo extension), its extension is
                            ' stripped, and the selection is saved there. F3 is updated so that
                            ' the SORTBY step sorts the file actually written.
                            If IO.File.Exists(F3) And Not Op.Args("REPLACE").IsInit Then
                                Path3 = SELRAZO.Config.Fonctions.GetFreeFile(path, F2, "selrazo")
                                Path3 = Path3.Substring(0, Path3.LastIndexOf("."))
                                IA.SauverMSHSelection(Path3, ArrayIndexSelection)
                                onInfoLogATTENTION("Le fichier " + path + "." + F2 + " existe déjà !")
                                onInfoLogNOTE("Exportation vers " + Path3 + Ext.ToLower)
                                F3 = Path3 + Ext.ToLower
                            Else
                                ' Otherwise the selection is written at the folder plus name,
                                ' passed without extension as on the free-name branch.
                                IA.SauverMSHSelection(path + F2, ArrayIndexSelection)
                            End If
                        Else
                            ' Without a selection, the whole current layer is saved under F3,
                            ' extension included.
                            IA.SauverMSH(F3)
                        End If

                        'Tri du fond de carte nouvellement créé
                        If Config.Fonctions.FondCarteExist(F3) And Op.Args("SORTBY").IsInit Then
                            ' Sorting runs only when the saved map exists and SORTBY is given.
                            ' SORTBY is a space-separated list, and every name must be a variable
                            ' of the new table; otherwise the sort is skipped, with a warning per
                            ' missing name.
                            Dim IsSortOK As Boolean = True
                            Dim MyTable As New MyTable
                            ' The new map's attribute table has the same base name with the
                            ' selrazo extension.
                            MyTable.Fichier = F3.Substring(0, F3.LastIndexOf(".")) + ".selrazo"
                            Dim listevar As String = Op.Args("SORTBY").GetString("")
                            Dim splitvar As String() = listevar.Split(" ")
                            Dim avar2 As String
                            For Each avar2 In splitvar
                                If Not MyTable.VariablesAttributs.VariableExiste(avar2) Then
                                    onInfoLogATTENTION("La variable " + avar2 + " n'est pas dans la table, le fond de carte ne sera pas trié !")
                                    IsSortOK = False
                                End If
                            Next
                            If IsSortOK Then
                                Dim Myassembly As Assembly = Assembly.GetExecutingAssembly()
                                ' The sort is a procedure text embedded in the assembly. Its
                                ' placeholders are filled, then the text is sent through the
                                ' Compile event with Silent True and Forced True.
                                Dim MyStream As Stream = Myassembly.GetManifestResourceStream("SELRAZO.Carte.PGM.TriMSH.mat")
                                Dim myStreamReader As New StreamReader(MyStream)
                                Dim MyProc As String = myStreamReader.ReadToEnd()
                                myStreamReader.Close()

                                'Remplacement des strings de variables du fichier TriMSH.mat
                                MyProc = MyProc.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(F3))
                                ' ##SOURCE## receives the library.name form of the saved map,
                                ' ##TEMPMSH## a free temporary name in TEMP, and ##SORTBY## the
                                ' variable list as typed.
                                Dim FILETEMP As String = Config.Fonctions.GetFreeFile("TEMP", "_TriMSH", ".msh")
                                MyProc = MyProc.Replace("##TEMPMSH##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(FILETEMP))
                                MyProc = MyProc.Replace("##SORTBY##", listevar)
                                onCompile(MyProc, True, True)
                                onInfoLogNOTE("Fond de carte trié par " + listevar)
                            End If
                        End If
                    End If
                End If
                ' The NOTE shows the name built from FICHIER, also when a free name was used for
                ' an MSH export.
                onInfoLogNOTE("Exportation vers " + F1 + "." + F2 + Ext)
            Next
        End If
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' EXPORTXY. Writes coordinates through the control to the .selrazo named by FICHIER. It does
    ''' nothing without a current layer, and an invalid path is an ERREUR.
    ''' </summary>
    Private Sub GestionEXPORTXY(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer d'export.", Op)
        End If

        If Not IA Is Nothing Then
            If Op.Args("FICHIER").IsInit Then
                ' FICHIER is resolved with the .selrazo extension before the path is validated;
                ' without FICHIER nothing is exported.
                Dim path As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), ".selrazo")
                If Not Config.Fonctions.IsValidePathMSHorSELRAZO(path) Then
                    Throw New MyErreurException("Le prefix " + Op.Args("FICHIER").GetString("") + " n'est pas un chemin valide !", Op)
                End If
                mCC.ExportXY(path)
            End If
        End If
    End Sub

    ''' <summary>
    ''' REDUCTION simplifies the point arrays of every base-map object with tolerance TOLERANCE
    ''' through MyDouglasPeuker, and saves the simplified copy as the .msh named by SORTIE. Both
    ''' arguments are required; otherwise nothing happens.
    ''' </summary>
    Private Sub GestionREDUCTION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de réduction.", Op)
        End If

        If Not IA Is Nothing Then
            If Op.Args("SORTIE").IsInit And Op.Args("TOLERANCE").IsInit Then

                ' SORTIE is resolved with .msh and must be a valid path before any work is done.
                Dim path As String = Config.Fonctions.RenvoiFichier(Op.Args("SORTIE").GetString(""), ".msh")
                If Not Config.Fonctions.IsValidePathMSHorSELRAZO(path) Then
                    Throw New MyErreurException("Le prefix " + Op.Args("SORTIE").GetString("") + " n'est pas un chemin valide !", Op)
                End If

                'On prend tous les points de la carte
                'et on les transforme dans un tableau de MyTriPointArray
                Dim ArrayOp As New Generic.List(Of MyTriPointArray)
                ' Arrays are gathered object by object, then part by part; the write-back below
                ' relies on this same order.
                For i As Integer = 0 To mCC.mCarte.Count - 1
                    Dim O As MyCarte
                    O = mCC.mCarte.Item(i)

                    For k As Integer = 0 To O.mPts.Count - 1
                        Dim op1 As MyTriPointArray
                        ' Each array is cloned, so the reduction receives copies.
                        op1 = O.mPts(k).mOp.Clone
                        ArrayOp.Add(op1)
                    Next

                Next

                'On met ce tableau de MyTriPointArray 
                'dans la classe de Douglas Peuker
                'avec une tolérance
                'contenue dans l'ihm = 10 (par ex) (en mètres)

                Dim Tol As Double = Op.Args("TOLERANCE").GetNumber("0")
                Dim DP As New MyDouglasPeuker(ArrayOp, Tol)
                ' Progress events of the reduction are relayed to the control's panel only while
                ' Execute runs.
                AddHandler DP.AffichePanel, AddressOf onAffichePanel
                DP.Execute() ' effectue la réduction
                RemoveHandler DP.AffichePanel, AddressOf onAffichePanel

                'puis on reconstruit une carte à partir de cette classe avec le nbr de points réduits
                'DP.nbptsOut = réduction.arrayOpOut (les nouveaux points)
                'et on exporte cette copie en msh (à partir du nom de fichier contenu dans l'ihm = option sortie)

                'clonage de la carte originelle (sur laquelle le fichier msh est chargé) :
                Dim myClone As MyCartes
                ' The copy is made without a spatial index and then receives the reduced arrays.
                myClone = mCC.mCarte.CloneSansSpatialIndex

                '...avec seulement les points réduits
                Dim j As Integer
                ' j walks mArrayOpOut in the same object-then-part order used to build ArrayOp.
                ' For example, objects with 3 and 2 parts take outputs 0-2 and 3-4. The output
                ' must hold one array per input array.
                j = 0

                For i As Integer = 0 To myClone.Count - 1
                    Dim O As MyCarte
                    O = myClone.Item(i)

                    For k As Integer = 0 To O.mPts.Count - 1
                        O.mPts.Item(k).mOp = DP.mArrayOpOut(j)
                        j += 1
                    Next
                Next

                ' With a projection, the copy's origin bounds are recomputed from its reduced
                ' geometry before saving.
                If Not mCC.mCarte.mProjection Is Nothing Then
                    myClone.OrigineBounds = myClone.SetOrigineBounds
                End If
                ' The file name is resolved again from SORTIE, giving the same path as the one
                ' validated above.
                myClone.SauverMSH(Config.Fonctions.RenvoiFichier(Op.Args("SORTIE").GetString(""), ".msh"))

                ' DP is cleared only after the copy has been saved.
                DP.Clear()
                onInfoLogNOTE("Réduction vers " + Op.Args("SORTIE").GetString("") + " effectuée avec succès")
            End If
        End If
    End Sub

#End Region

#Region "GestionAnalyses Statistiques et Classifications"

    ''' <summary>
    ''' ANALYSE builds the classes of the current layer's analysis variable. Q7, Q6, Q5 or Q4 choose
    ''' a predefined profile, the first match winning in that order. PERSO takes either PERCENTILES
    ''' (class bounds as fractions) or VALEURS (bounds as values). Refused in selection mode,
    ''' without a layer or without an attribute table; no recognised argument is a warning.
    ''' </summary>
    Private Sub GestionANALYSE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
        End If

        ' The selection check comes before the IA check, so selection mode is reported even when
        ' no layer is current.
        If IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir d'analyse sur une sélection.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If

        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        End If
        ' P starts at Q6, but each branch sets it explicitly before use.
        Dim P As MyIntervals.ProfilIntervalle = MyIntervals.ProfilIntervalle.Q6
        If Op.Args("Q7").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q7
            CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q6").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q6
            CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q5").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q5
            CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("Q4").IsInit Then
            P = MyIntervals.ProfilIntervalle.Q4
            CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(P)
        ElseIf Op.Args("PERSO").IsInit Then

            If Op.Args("PERCENTILES").IsInit Then
                ' The default is six bounds from 0.05 to 1.01. The list is split on commas, so
                ' decimals must be written with a dot.
                Dim ValPCT As String = Op.Args("PERCENTILES").GetString("0.05,0.2,0.4,0.6,0.8,1.01")
                Dim ValPCTArray As String() = ValPCT.Split(",")
                Dim PCT(ValPCTArray.Length - 1) As Double
                For i As Integer = 0 To ValPCTArray.Length - 1
                    Try
                        ' The dot is swapped for a comma and CType parses with the current
                        ' culture, so 0.2 becomes 0,2 and reads as 0.2 where the comma is the
                        ' decimal separator. A non-numeric item is an ERREUR.
                        PCT(i) = CType(ValPCTArray(i).Replace(".", ","), Double)
                    Catch e As Exception
                        Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                    End Try
                Next
                CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(PCT)
            ElseIf Op.Args("VALEURS").IsInit Then

                ' For VALEURS, the layer's value vector is loaded into MyIntervallesQuartiles, so
                ' that GetBornesPCT can report percentile bounds matching the given values.
                Dim Ipct As New MyIntervallesQuartiles
                Dim oVecteur As Double() = CType(IA, IDiscretisable).GetVecteurValeur
                Ipct.SetValues(oVecteur)

                ' The default value bounds are 0,5,25,75,90,100. As with PERCENTILES, items are
                ' split on commas and dots become commas before parsing, so 2.5 becomes 2,5.
                Dim ValVAR As String = Op.Args("VALEURS").GetString("0,5,25,75,90,100")
                Dim ValVARArray As String() = ValVAR.Split(",")
                Dim VAR(ValVARArray.Length - 1) As Double
                For i As Integer = 0 To ValVARArray.Length - 1
                    Try
                        VAR(i) = CType(ValVARArray(i).Replace(".", ","), Double)
                    Catch e As Exception
                        Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                    End Try
                Next

                ' The bounds are set as a whole, then again one by one with the True flag; both
                ' steps happen before the two bound arrays are read.
                Ipct.SetBornesValeur(VAR)

                For i As Integer = 0 To ValVARArray.Length - 1
                    Ipct.SetBornesValeur(i, VAR(i), True)
                Next

                ' The classes receive both the percentile bounds and the value bounds computed by
                ' Ipct.
                CType(IA, IDiscretisable).CreeClasseQuartilesSansRedraw(Ipct.GetBornesPCT, Ipct.GetBornesValeurs)
            Else
                ' PERSO without PERCENTILES or VALEURS is only a warning, as is ANALYSE without
                ' any profile argument.
                Throw New MyAttentionException("Avec l'argument PERSO, vous devez spécifier des percentiles", Op)
            End If
        Else
            Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
        End If
    End Sub

    ''' <summary>
    ''' CREERVARIABLE adds a new variable to the current layer's attributes from NOM, TYPE,
    ''' LONGUEUR, FORMAT and LABEL. The name is upper-cased and stripped of enclosing single quotes.
    ''' An existing name is a warning, and nothing is added.
    ''' </summary>
    Private Sub GestionCREERVARIABLE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If

        If IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
        End If

        'création d'une variable tampon
        Dim v As New Parseur.MyVariable

        'définition du nom de la variable
        If Op.Args("NOM").IsInit Then
            ' Upper-casing comes first and quote stripping second, so 'pop' ends as POP.
            v.Nom = Op.Args("NOM").GetString("").ToUpper
            If v.Nom <> "" Then
                ' Quotes are stripped only when both ends have one and something lies between:
                ' 'AB' gives AB, while '' (length 2) is kept as is.
                If v.Nom.StartsWith("'") And v.Nom.EndsWith("'") AndAlso v.Nom.Length > 2 Then
                    v.Nom = v.Nom.Substring(1, v.Nom.Length - 2)
                End If
            End If
        Else
            Throw New MyAttentionException("L'option CREERVARIABLE requiert la définition d'une variable avec l'argument NOM.", Op)
        End If

        'vérification de l'existence de la variable dans la table des attributs
        If IA.TableSELRAZO.VariablesAttributs.VariableExiste(v.Nom) Then
            ' Existence is tested with the cleaned name against the table's attribute variables.
            Throw New MyAttentionException("La variable " + v.Nom + " existe déjà dans la table " + IA.TableSELRAZO.Fichier, Op)
        End If

        'définition ou non du type de variable
        If Op.Args("TYPE").IsInit Then
            ' TYPE is parsed by GetTypeVariable, with the name of member 0 as default; without
            ' TYPE the type is 0.
            v.mType = MyVariable.GetTypeVariable(Op.Args("TYPE").GetString(CType(0, MyVariable.TypeDeVariable).ToString))
        Else
            v.mType = 0
        End If
        ' A length is read only for type 1, from LONGUEUR with default 64.
        If v.mType = 1 Then
            v.Longueur = Op.Args("LONGUEUR").GetInteger(64)
        End If

        v.mFormat = Op.Args("FORMAT").GetString("")
        v.Label = Op.Args("LABEL").GetString("")

        'on tire les cotes si elles existent...
        If v.mFormat <> "" Then
            ' FORMAT and LABEL get the same quote stripping as NOM, but no upper-casing.
            If v.mFormat.StartsWith("'") And v.mFormat.EndsWith("'") AndAlso v.mFormat.Length > 2 Then
                v.mFormat = v.mFormat.Substring(1, v.mFormat.Length - 2)
            End If
        End If

        If v.Label <> "" Then
            If v.Label.StartsWith("'") And v.Label.EndsWith("'") AndAlso v.Label.Length > 2 Then
                v.Label = v.Label.Substring(1, v.Label.Length - 2)
            End If
        End If

        'ajout de la variable
        IA.AddVariable(v)
    End Sub

    ''' <summary>
    ''' AFFECTERVALEUR writes VALEUR into VAR for every selected row, or for every row of the
    ''' attribute table outside selection mode. A numeric variable accepts only a numeric value.
    ''' </summary>
    Private Sub GestionAFFECTERVALEUR(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim v As MyVariable
            Dim Valeur As String
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option AFFECTERVALEUR requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            ' VAR is checked against IA.Variables as given, without upper-casing.
            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If
            v = IA.Variables.Variable(VarNom)

            If Op.Args("VALEUR").IsInit Then
                ' For numeric variables the dot is turned into a comma, so 3.5 becomes 3,5 before
                ' IsNumeric checks it under the current culture.
                If MyVariable.IsTypeNumeric(v.mType) Then
                    Valeur = Op.Args("VALEUR").GetString("").Replace(".", ",")
                Else
                    Valeur = Op.Args("VALEUR").GetString("")
                End If
            Else
                Throw New MyAttentionException("L'option AFFECTERVALEUR requiert la définition d'une valeur avec l'argument VALEUR.", Op)
            End If

            If MyVariable.IsTypeNumeric(v.mType) Then
                If Not IsNumeric(Valeur) Then
                    Throw New MyAttentionException("La valeur pour la variable " + VarNom + " doit être numérique.", Op)
                End If
            End If

            v.Valeur = Valeur
            Try
                If IsSelection Then
                    ' Selection mode writes only the selected rows. A layer without an attribute
                    ' table fails inside this Try and is logged as a warning.
                    MyFichier.AffecterValeurSelection(IA.TableSELRAZO, v, ArrayIndexSelection)
                Else
                    ' For the whole table, row numbers run from 1 to N, so the list is one-based:
                    ' N=3 gives 1, 2, 3.
                    Dim ArraySelection As ArrayList = New ArrayList
                    For iligne As Integer = 1 To IA.TableSELRAZO.N
                        ArraySelection.Add(iligne)
                    Next
                    MyFichier.AffecterValeurSelection(IA.TableSELRAZO, v, ArraySelection)
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)
            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option AFFECTERVALEUR, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' SETDISQUES adds VAR to the disc diagrams of the current layer, with fill and maximum size
    ''' from the option; with MASQUER it removes VAR from the diagram variables. Either way the
    ''' layer's diagram type becomes Disques, so a later SETBATONS or SETSECTEURS switches the whole
    ''' layer's type.
    ''' </summary>
    Private Sub GestionSETDISQUES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option SETDISQUES requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If

            Try
                Dim v As MyVariable = IA.Variables.Variable(VarNom)
                ' MASQUER clears both supplementary flags, so the variable drops out of the
                ' diagrams, and still sets the diagram type.
                If Op.Args("MASQUER").IsInit Then
                    IA.Variables.Variable(VarNom).IsVariableSupplementaire = False
                    IA.Variables.Variable(VarNom).IsSupplementaire = False
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Disques
                Else
                    ' LMAX and HMAX, defaults 20 and 50, are read as integers and stored as the
                    ' variable's maximum width and height.
                    Dim MaxL As Single = Op.Args("LMAX").GetInteger(20)
                    Dim MaxH As Single = Op.Args("HMAX").GetInteger(50)

                    ' The fill is read with the variable's current fill as base, so unset
                    ' arguments keep their previous values.
                    IA.Variables.Variable(VarNom).mBack = MyPathBackground.GetFromOption(Op, IA.Variables.Variable(VarNom).mBack, True)
                    IA.Variables.Variable(VarNom).LargeurMax = MaxL
                    IA.Variables.Variable(VarNom).HauteurMax = MaxH
                    ' The diagram type is set before SetDiagrammesVar registers the variable for
                    ' the diagrams.
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Disques
                    'variables supplémentaires
                    IA.SetDiagrammesVar(VarNom, True, False)
                End If

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETDISQUES, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' SETBATONS takes the same steps as SETDISQUES with the Batons diagram type; MASQUER removes
    ''' VAR from the diagrams, and the layer's type still becomes Batons.
    ''' </summary>
    Private Sub GestionSETBATONS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option SETBATONS requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If

            Try
                Dim v As MyVariable = IA.Variables.Variable(VarNom)
                If Op.Args("MASQUER").IsInit Then
                    IA.Variables.Variable(VarNom).IsVariableSupplementaire = False
                    IA.Variables.Variable(VarNom).IsSupplementaire = False
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Batons
                Else
                    Dim MaxL As Single = Op.Args("LMAX").GetInteger(20)
                    Dim MaxH As Single = Op.Args("HMAX").GetInteger(50)

                    IA.Variables.Variable(VarNom).mBack = MyPathBackground.GetFromOption(Op, IA.Variables.Variable(VarNom).mBack, True)
                    IA.Variables.Variable(VarNom).LargeurMax = MaxL
                    IA.Variables.Variable(VarNom).HauteurMax = MaxH
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Batons
                    'variables supplémentaires
                    IA.SetDiagrammesVar(VarNom, True, False)
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETBATONS, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' SETSYMBOLES works like SETDISQUES with the Symboles type. Instead of a fill, the variable
    ''' may receive a symbol read from the .mis file named by SYMBOLE.
    ''' </summary>
    Private Sub GestionSETSYMBOLES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option SETSYMBOLES requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If

            Try
                Dim v As MyVariable = IA.Variables.Variable(VarNom)
                If Op.Args("MASQUER").IsInit Then
                    IA.Variables.Variable(VarNom).IsVariableSupplementaire = False
                    IA.Variables.Variable(VarNom).IsSupplementaire = False
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Symboles
                Else
                    Dim MaxL As Single = Op.Args("LMAX").GetInteger(20)
                    Dim MaxH As Single = Op.Args("HMAX").GetInteger(50)

                    IA.Variables.Variable(VarNom).LargeurMax = MaxL
                    IA.Variables.Variable(VarNom).HauteurMax = MaxH
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Symboles
                    If Op.Args("SYMBOLE").IsInit Then

                        Dim SymbolePath As String = Op.Args("SYMBOLE").GetString("")
                        ' SYMBOLE is resolved with the mis extension. A missing file is a warning
                        ' that skips the rest, so the variable is then not registered for the
                        ' diagrams.
                        SymbolePath = Config.Fonctions.RenvoiFichier(SymbolePath, "mis")
                        If Not IO.File.Exists(SymbolePath) Then
                            Throw New MyAttentionException("Le fichier " + SymbolePath + " est introuvable.", Op)
                        End If

                        ' The symbol is opened from the file and stored on the variable before
                        ' SetDiagrammesVar runs.
                        IA.Variables.Variable(VarNom).mSymbol = Utilities.Symboles.MySymbole.Open(SymbolePath)

                    End If
                    'variables supplémentaires
                    IA.SetDiagrammesVar(VarNom, True, False)
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSYMBOLES, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' SETSECTEURS takes the same steps as SETDISQUES with the Secteurs diagram type.
    ''' </summary>
    Private Sub GestionSETSECTEURS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option SETSECTEURS requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If

            Try
                Dim v As MyVariable = IA.Variables.Variable(VarNom)
                If Op.Args("MASQUER").IsInit Then
                    IA.Variables.Variable(VarNom).IsVariableSupplementaire = False
                    IA.Variables.Variable(VarNom).IsSupplementaire = False
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Secteurs
                Else
                    Dim MaxL As Single = Op.Args("LMAX").GetInteger(20)
                    Dim MaxH As Single = Op.Args("HMAX").GetInteger(50)

                    IA.Variables.Variable(VarNom).mBack = MyPathBackground.GetFromOption(Op, IA.Variables.Variable(VarNom).mBack, True)
                    IA.Variables.Variable(VarNom).LargeurMax = MaxL
                    IA.Variables.Variable(VarNom).HauteurMax = MaxH
                    IA.Graphs.mType = MyGraph.TypeDiagramme.Secteurs
                    'variables supplémentaires
                    IA.SetDiagrammesVar(VarNom, True, False)
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSECTEURS, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try


        End If
    End Sub

    ''' <summary>
    ''' SETSECTEURSAFFRONTES takes the same steps as SETDISQUES with the SecteursAffrontes type; it
    ''' is dispatched before SETSECTEURS because of their shared prefix.
    ''' </summary>
    Private Sub GestionSETSECTEURSAFFRONTES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Dim VarNom As String
            If Op.Args("VAR").IsInit Then
                VarNom = Op.Args("VAR").GetString("")
            Else
                Throw New MyAttentionException("L'option SETSECTEURSAFFRONTES requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            If Not IA.Variables.VariableExiste(VarNom) Then
                Throw New MyErreurException("La variable " + VarNom + " n'existe pas dans la table d'attributs de la couche " + IA.NomCouche, Op)
            End If

            Try
                Dim v As MyVariable = IA.Variables.Variable(VarNom)
                If Op.Args("MASQUER").IsInit Then
                    IA.Variables.Variable(VarNom).IsVariableSupplementaire = False
                    IA.Variables.Variable(VarNom).IsSupplementaire = False
                    IA.Graphs.mType = MyGraph.TypeDiagramme.SecteursAffrontes
                Else
                    Dim MaxL As Single = Op.Args("LMAX").GetInteger(20)
                    Dim MaxH As Single = Op.Args("HMAX").GetInteger(50)


                    IA.Variables.Variable(VarNom).mBack = MyPathBackground.GetFromOption(Op, IA.Variables.Variable(VarNom).mBack, True)
                    IA.Variables.Variable(VarNom).LargeurMax = MaxL
                    IA.Variables.Variable(VarNom).HauteurMax = MaxH
                    IA.Graphs.mType = MyGraph.TypeDiagramme.SecteursAffrontes
                    'variables supplémentaires
                    IA.SetDiagrammesVar(VarNom, True, False)
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSECTEURSAFFRONTES, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try


        End If
    End Sub

#End Region

#Region "Gestion Titre et Image"

    ''' <summary>
    ''' TITRE manages the map's titles. FICHIER loads a title from XML, then either adds it
    ''' (AJOUTER) or copies it onto title TITREID, and ends the option. Otherwise TITREID edits an
    ''' existing title, or removes it with SUPPRIMER, and AJOUTER builds a new one. The text comes
    ''' from TEXTENOM, FICHIERTXT or TEXTE, followed by bounds, anchor and SAVEAS. All failures are
    ''' logged as warnings.
    ''' </summary>
    Private Sub GestionTITRE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim path As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), "xml")
                Dim pathtxt As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIERTXT").GetString(""))
                ' TITREID is a zero-based index into mTitre2; the default -1 matches no title.
                Dim TitreID As Integer = Op.Args("TITREID").GetInteger(-1)
                ' POSITIONX and POSITIONY give the centre of the title, not its corner.
                Dim PositionXYRelative As New PointF(Op.Args("POSITIONX").GetNumber(0), Op.Args("POSITIONY").GetNumber(0))
                Dim mytitre As MyTitre2 = Nothing
                Dim AjouterTitre As Boolean = False

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

                ' CLEAR removes all titles before anything else, so CLEAR with AJOUTER leaves only
                ' the title added by this option.
                If Op.Args("CLEAR").IsInit Then mCC.mCarte.mTitre2.Clear()

                ' An existing XML file wins over every other argument: the option ends right after
                ' loading it.
                If IO.File.Exists(path) Then
                    Dim MyTitreTMP As New MyTitre2
                    MyTitreTMP.SetOpenXML(path)
                    If Op.Args("AJOUTER").IsInit Then
                        mCC.mCarte.mTitre2.Add(MyTitreTMP)
                    Else
                        ' An out-of-range TITREID is ignored without a message on this path.
                        If TitreID > -1 And TitreID < mCC.mCarte.mTitre2.Count Then
                            Dim TitreCible As MyTitre2 = CType(mCC.mCarte.mTitre2.Item(TitreID), MyTitre2)
                            TitreCible.GetProprietesFrom(MyTitreTMP)
                        End If
                    End If
                    Exit Sub
                End If

                'on change directement les propriétés du titre en cours
                If TitreID > -1 And TitreID < mCC.mCarte.mTitre2.Count Then

                    ' SUPPRIMER acts only with a valid TITREID, and it ends the option.
                    If Op.Args("SUPPRIMER").IsInit Then
                        mCC.mCarte.mTitre2.Remove(TitreID)
                        Exit Sub
                    End If
                    mytitre = CType(mCC.mCarte.mTitre2.Item(TitreID), MyTitre2)
                    AjouterTitre = False
                    ' A slot holding Nothing is replaced by a new title, which is added only if
                    ' TEXTE is given.
                    If mytitre Is Nothing Then
                        mytitre = New MyTitre2
                        AjouterTitre = True
                        onInfoLogATTENTION("Le titre " + TitreID.ToString + " n'existe pas, un nouveau titre va donc être créé.")
                    End If
                ElseIf Op.Args("AJOUTER").IsInit Then
                    ' AJOUTER without a valid TITREID starts a blank title.
                    mytitre = New MyTitre2
                    AjouterTitre = True
                ElseIf Not Op.Args("SAVEAS").IsInit Then
                    onInfoLogATTENTION("Vous devez spécifier un des arguments SUPPRIMER, AJOUTER ou TITREID à l'option TITRE.")
                End If

                ' A predefined text named by TEXTENOM replaces the title's text object; an unknown
                ' name only warns.
                If Op.Args("TEXTENOM").IsInit Then
                    If MyTexte.NomExist(Op.Args("TEXTENOM").GetString("")) Then
                        mytitre.mT = MyTexte.Open(Op.Args("TEXTENOM").GetString(""))
                    Else
                        onInfoLogATTENTION("Le texte prédéfini " + Op.Args("TEXTENOM").GetString("") + " n'existe pas.")
                    End If
                End If

                ' A text file of 32000 bytes or more is replaced by the text "Fichier trop long".
                ' Files are read with the SELRAZO encoding from the configuration.
                If IO.File.Exists(pathtxt) Then
                    Dim fp As Stream = New FileStream(pathtxt, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    Dim myStreamReader As New StreamReader(fp, System.Text.Encoding.GetEncoding(Config.CONFIG.GENERAL.EncodageSELRAZO))
                    Dim MyProc As String
                    If fp.Length < 32000 Then
                        MyProc = myStreamReader.ReadToEnd()
                    Else
                        MyProc = "Fichier trop long"
                    End If
                    myStreamReader.Close()
                    mytitre.mT.MacroTexte = MyProc
                    mytitre.mT.Texte = MyProc
                Else
                    If Op.Args("TEXTE").IsInit Then
                        mytitre.mT.MacroTexte = Op.Args("TEXTE").GetString("")
                        mytitre.mT.Texte = Op.Args("TEXTE").GetString("")
                    End If
                End If

                ' Width and height default to the current bounds, so a title can be moved without
                ' being resized.
                Dim Size As New SizeF(Op.Args("LARGEUR").GetNumber(mytitre.mBounds.Width), Op.Args("HAUTEUR").GetNumber(mytitre.mBounds.Height))
                ' The corner is computed from the centre: POSITIONX 200 with LARGEUR 100 gives X =
                ' 200 - 50 = 150. The Single values are converted to integers for the Rectangle.
                mytitre.mBounds = New Rectangle(PositionXYRelative.X - Size.Width / 2, PositionXYRelative.Y - Size.Height / 2, Size.Width, Size.Height)
                If Op.Args("ANCRE").IsInit Then
                    ' When the parse fails, TryParse leaves the enum's default value in Ancre, and
                    ' the second warning reports that value.
                    If Not System.Enum.TryParse(Of Base.Divers.AncreEnum)(Op.Args("ANCRE").GetString("Flottant"), mytitre.Ancre) Then
                        onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option TITRE")
                        onInfoLogATTENTION("La valeur " + mytitre.Ancre.ToString + " a été utilisée")
                    End If
                End If

                ' A new title joins mTitre2 only when TEXTE was given; text from FICHIERTXT or
                ' TEXTENOM alone does not count.
                If AjouterTitre Then
                    If Op.Args("TEXTE").IsInit Then
                        mCC.mCarte.mTitre2.Add(mytitre)
                    Else
                        onInfoLogATTENTION("Pour créer un nouveau titre, vous devez définir l'argument TEXTE.")
                    End If
                End If

                ' SAVEAS writes the title as XML, resolved with the xml extension, after all other
                ' changes.
                If Op.Args("SAVEAS").IsInit Then
                    mytitre.SaveXML(Config.Fonctions.RenvoiFichier(Op.Args("SAVEAS").GetString(""), "xml"))
                End If

            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option TITRE, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ARRIEREPLAN sets the map's background. Unprefixed arguments give the inner fill,
    ''' CADRE-prefixed ones the frame fill, and BORD-prefixed ones the border, each read with the
    ''' current value as base. Failures are only logged as warnings.
    ''' </summary>
    Private Sub GestionARRIEREPLAN(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de couche.", Op)
        End If
        Dim B As MyCadreBackground = mCC.mCarte.mBackGround
        If Op.IsInit Then
            Try
                'Remplissage des caractéristiques de l'arrière plan
                B.mBack = MyBackPathInterieur.GetBackFromOption(Op, B.mBack)
                ' The CADRE prefix selects the arguments for the frame fill, just as BORD below
                ' selects those for the outline.
                B.BackCadre = MyBackPathInterieur.GetBackFromOption(Op, "CADRE", B.BackCadre)
                B.mBord = MyBordReseau.GetBordFromOption(Op, "BORD", B.mBord)
                If Op.IsMessages Then onInfoLog(Op.GetMessages)
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ARRIEREPLAN, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' IMAGE adds a picture from FICHIER to the map at X, Y with size WIDTH by HEIGHT (defaults 0,
    ''' 0, 400, 300), with optional transparent colour, opacity and anchor. A file that does not
    ''' exist is skipped without a message.
    ''' </summary>
    Private Sub GestionIMAGE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim path As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""))
                Dim ColorTransparent As Color = Op.Args("COLORTRANSPARENT").GetColor(Color.White)
                Dim IsTransparent As Boolean = Op.Args("ISTRANSPARENT").IsInit
                Dim Opacite As Integer = Op.Args("OPACITE").GetInteger(100)
                Dim PositionXY As New Point(Op.Args("X").GetInteger(0), Op.Args("Y").GetInteger(0))
                ' The size is read as integers and later applied through SetBounds together with
                ' the position.
                Dim Size As New Size(Op.Args("WIDTH").GetInteger(400), Op.Args("HEIGHT").GetInteger(300))

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

                If IO.File.Exists(path) Then
                    Dim MyImage As New MyImage
                    MyImage.ColorTransparent = ColorTransparent
                    MyImage.IsTransparent = IsTransparent
                    MyImage.FullPath = path
                    MyImage.Opacite = Opacite
                    MyImage.ConserveProportion = False
                    MyImage.SetBounds(New Rectangle(PositionXY.X, PositionXY.Y, Size.Width, Size.Height))

                    If Op.Args("ANCRE").IsInit Then
                        If Not System.Enum.TryParse(Of Base.Divers.AncreEnum)(Op.Args("ANCRE").GetString("Flottant"), MyImage.Ancre) Then
                            onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option IMAGE")
                            onInfoLogATTENTION("La valeur " + MyImage.Ancre.ToString + " a été utilisée")
                        End If
                    End If
                    ' Each IMAGE option adds another picture; no existing picture is replaced.
                    mCC.mCarte.mImages.Add(MyImage)
                End If

            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option IMAGE, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Gestion des Options de Pour les Analyses Graphiques sur Points"

    ''' <summary>
    ''' POINTS changes the symbol (puce) of a point layer to the predefined one named by PUCE,
    ''' either for the selected points or for the whole layer. Other layer types only log a warning.
    ''' </summary>
    Private Sub GestionPOINTS(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de points.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                If IsSelection Then
                    'c'est une sélection
                    'utilisation de la sélection pour retourner un tableau d'indexes
                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            onInfoLogATTENTION("L'option POINTS ne peut s'appliquer qu'à une couche de points")
                        Case Fonctions.TypeDeParent.Point

                            ' Each selected point gets its own symbol opened from the name; an
                            ' unknown name leaves the points unchanged.
                            Dim c As MyVilles = mCC.mCarte.mVilles(IA.NomCouche)
                            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                Dim d As Couches.Points.MyPuce = c.Item(ArrayIndexSelection(i)).Puce
                                If Utilities.Dessin.MyPuce.NomExist(Op.Args("PUCE").GetString("")) Then
                                    d.mPuce = Utilities.Dessin.MyPuce.Open(Op.Args("PUCE").GetString(""))
                                End If
                            Next
                        Case Fonctions.TypeDeParent.Reseau
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de réseaux")

                        Case Fonctions.TypeDeParent.Polygone
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de polygônes")

                        Case Fonctions.TypeDeParent.Flux
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de flux")
                        Case Fonctions.TypeDeParent.Cercle
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de cercles")

                    End Select
                Else
                    'cas d'une nouvelle couche
                    Select Case IA.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            onInfoLogATTENTION("L'option POINTS ne peut s'appliquer qu'à une couche de points")
                        Case Fonctions.TypeDeParent.Point

                            Dim c As MyVilles = mCC.mCarte.mVilles(IA.NomCouche)
                            ' For the whole layer, the layer's symbol is replaced, then pushed to
                            ' every point.
                            If Utilities.Dessin.MyPuce.NomExist(Op.Args("PUCE").GetString("")) Then
                                c.Puce.mPuce = Utilities.Dessin.MyPuce.Open(Op.Args("PUCE").GetString(""))
                            End If
                            ' Propagation runs even when PUCE is unknown, reapplying the unchanged
                            ' layer symbol.
                            c.ChangeProprietesItemsPuces()
                        Case Fonctions.TypeDeParent.Reseau
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de réseaux")

                        Case Fonctions.TypeDeParent.Polygone
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de polygônes")

                        Case Fonctions.TypeDeParent.Flux
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de flux")
                        Case Fonctions.TypeDeParent.Cercle
                            onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de cercles")
                    End Select
                End If

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POINTS, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Gestion des Zooms"
    ''' <summary>
    ''' ZOOM changes the view. SELECTION zooms to the selected objects or to the whole current
    ''' layer; X, Y, WIDTH, HEIGHT to a rectangle in map coordinates. CENTREX/CENTREY or
    ''' LONGITUDE/LATITUDE recentre the view, at PCT percent or at the current zoom, and PCT alone
    ''' zooms about the centre of the view. The first matching argument set wins.
    ''' </summary>
    Private Sub GestionZOOM(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        ' Rectangle zooms only record ReturnZoom and IsZoom here and are applied once after the
        ' Try; centred zooms are applied at once through MyZoom.
        Dim IsZoom As Boolean = False
        Dim ReturnZoom As MyRectangleF

        If Op.IsInit Then
            Try
                If Op.Args("SELECTION").IsInit Then
                    If IsSelection Then
                        Select Case IA.TypeParent
                            Case Fonctions.TypeDeParent.Carte

                                ' Selected base-map objects are cloned into a temporary
                                ' collection, without propagating the selection, only to compute
                                ' their joint bounds.
                                Dim d As New MyCartes
                                For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                    Dim c As MyCarte = mCC.mCarte.ObjetByPositionDansFichier(ArrayIndexSelection(i))
                                    'on ajoute des objets
                                    'sans propagation de la sélection dans le propriétaire reconstitué
                                    d.Add(c.Clone, False)
                                Next
                                ' The ID index is built on the temporary collection before
                                ' SetOrigineBounds computes its real-world bounds, which are then
                                ' converted to picture-box coordinates.
                                d.ConstruitIDIndex()

                                'Calcul de la bound des objets cartes 
                                'mais dans un système de coords Carte / Image --> 1 pt = 1 pixel
                                Dim rf As RectangleF = mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(d.SetOrigineBounds)
                                'Convertion sous forme de rectangle de type PointF
                                'en sous forme de rectangle de type Double
                                ReturnZoom = New MyRectangleF(rf.X, rf.Y, rf.Width, rf.Height)
                                IsZoom = True

                            Case Fonctions.TypeDeParent.Point
                                Dim c As MyVilles = mCC.mCarte.mVilles(IA.NomCouche)

                                ' For points the bounds are built only when the layer holds more
                                ' than one point; otherwise IsZoom stays False and nothing
                                ' happens.
                                If c.Count > 1 Then
                                    'le zoom se construit sur plus d'un point
                                    ReturnZoom = New MyRectangleF
                                    Dim d As MyVille
                                    For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                        d = c.Item(ArrayIndexSelection(i))
                                        ' The first selected object's bounds seed ReturnZoom, and
                                        ' Union merges the bounds of the others.
                                        If i = 0 Then
                                            'Calcul de la bound des points 
                                            'mais dans un système de coords Ecran / Screen
                                            ReturnZoom = d.GetCarteBounds
                                        Else
                                            ReturnZoom.Union(d.GetCarteBounds)
                                        End If
                                    Next
                                    IsZoom = True
                                End If

                            Case Fonctions.TypeDeParent.Reseau
                                Dim c As MyReseaux = mCC.mCarte.mReseaux(IA.NomCouche)
                                ' Network, polygon and flow layers need at least one object.
                                If c.Count >= 1 Then
                                    'le zoom se construit sur plus d'un point
                                    ReturnZoom = New MyRectangleF
                                    Dim d As MyReseau
                                    For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                        d = c.Item(ArrayIndexSelection(i))
                                        If i = 0 Then
                                            'Calcul de la bound des points 
                                            'mais dans un système de coords Ecran / Screen
                                            ReturnZoom = d.GetCarteBounds
                                        Else
                                            ReturnZoom.Union(d.GetCarteBounds)
                                        End If
                                    Next
                                    IsZoom = True
                                End If

                            Case Fonctions.TypeDeParent.Polygone
                                Dim c As MyPolygones = mCC.mCarte.mPolygones(IA.NomCouche)
                                If c.Count >= 1 Then
                                    'le zoom se construit sur plus d'un point
                                    ReturnZoom = New MyRectangleF
                                    Dim d As MyPolygone
                                    For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                        d = c.Item(ArrayIndexSelection(i))
                                        If i = 0 Then
                                            'Calcul de la bound des points 
                                            'mais dans un système de coords Ecran / Screen
                                            ReturnZoom = d.GetCarteBounds
                                        Else
                                            ReturnZoom.Union(d.GetCarteBounds)
                                        End If
                                    Next
                                    IsZoom = True
                                End If

                            Case Fonctions.TypeDeParent.Flux
                                Dim c As MyFlux = mCC.mCarte.mFlux(IA.NomCouche)
                                If c.Count >= 1 Then
                                    'le zoom se construit sur plus d'un point
                                    ReturnZoom = New MyRectangleF
                                    Dim d As MyFlu
                                    For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                        d = c.Item(ArrayIndexSelection(i))
                                        If i = 0 Then
                                            'Calcul de la bound des points 
                                            'mais dans un système de coords Ecran / Screen
                                            ReturnZoom = d.GetCarteBounds
                                        Else
                                            ReturnZoom.Union(d.GetCarteBounds)
                                        End If
                                    Next
                                    IsZoom = True
                                End If
                            Case Fonctions.TypeDeParent.Cercle
                                Dim c As MyCercles = mCC.mCarte.mCercles(IA.NomCouche)
                                ' Circle layers, like point layers, need more than one circle for
                                ' the bounds to be built.
                                If c.Count > 1 Then
                                    'le zoom se construit sur plus d'un point
                                    ReturnZoom = New MyRectangleF
                                    Dim d As MyCercle
                                    For i As Integer = 0 To ArrayIndexSelection.Count - 1
                                        d = c.Item(ArrayIndexSelection(i))
                                        If i = 0 Then
                                            'Calcul de la bound des points 
                                            'mais dans un système de coords Ecran / Screen
                                            ReturnZoom = d.GetCarteBounds
                                        Else
                                            ReturnZoom.Union(d.GetCarteBounds)
                                        End If
                                    Next
                                    IsZoom = True
                                End If

                        End Select
                    Else
                        ' Outside selection mode, the bounds of the whole current layer are used.
                        ReturnZoom = IA.GetCarteBounds
                        IsZoom = True
                    End If

                    If Op.IsMessages Then onInfoLog(Op.GetMessages)
                ElseIf Op.Args("X").IsInit And Op.Args("Y").IsInit And Op.Args("WIDTH").IsInit And Op.Args("HEIGHT").IsInit Then
                    Dim CarteX As Double = Op.Args("X").GetNumber(0)
                    Dim CarteY As Double = Op.Args("Y").GetNumber(0)
                    Dim CarteWidth As Double = Op.Args("WIDTH").GetNumber(0)
                    Dim CarteHeigth As Double = Op.Args("HEIGHT").GetNumber(0)
                    ' Both sizes must be positive; otherwise only a warning is logged.
                    If CarteWidth > 0 And CarteHeigth > 0 Then
                        ' The real-world rectangle is converted to picture-box coordinates, the
                        ' same space as the selection bounds.
                        Dim Zoom As RectangleF = mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(New MyRectangleF(CarteX, CarteY, CarteWidth, CarteHeigth))
                        ReturnZoom = New MyRectangleF(Zoom.X, Zoom.Y, Zoom.Width, Zoom.Height)
                        IsZoom = True
                    Else
                        onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " + vbCrLf + "ATTENTION:" + vbTab + "vous devez spécifier les options WIDTH et HEIGHT > 0")
                    End If
                ElseIf Op.Args("CENTREX").IsInit And Op.Args("CENTREY").IsInit And Op.Args("PCT").IsInit Then
                    Dim CentreX As Double = Op.Args("CENTREX").GetNumber(0)
                    Dim CentreY As Double = Op.Args("CENTREY").GetNumber(0)
                    Dim dCentrePourcentage As Integer = Op.Args("PCT").GetInteger(100)
                    ' Centred zoom at PCT percent in projected coordinates; the LONGITUDE branches
                    ' pass True in the same position instead.
                    Dim MyZoom1 As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    MyZoom1.ZoomToReel(CentreX, CentreY, dCentrePourcentage, False, False)
                    MyZoom1.Dispose()
                ElseIf Op.Args("CENTREX").IsInit And Op.Args("CENTREY").IsInit Then
                    Dim CentreX As Double = Op.Args("CENTREX").GetNumber(0)
                    Dim CentreY As Double = Op.Args("CENTREY").GetNumber(0)
                    Dim MyZoom1 As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    ' Without PCT, the current ZoomFactor is kept (1.5 becomes 150 percent), so
                    ' the view is only recentred.
                    MyZoom1.ZoomToReel(CentreX, CentreY, CInt(mCC.mCarte.ZoomFactor * 100), False, False)
                    MyZoom1.Dispose()
                ElseIf Op.Args("LONGITUDE").IsInit And Op.Args("LATITUDE").IsInit And Op.Args("PCT").IsInit Then
                    Dim lng As Double = Op.Args("LONGITUDE").GetNumber(0)
                    Dim lat As Double = Op.Args("LATITUDE").GetNumber(0)
                    Dim dCentrePourcentage As Integer = Op.Args("PCT").GetInteger(100)
                    Dim MyZoom1 As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    MyZoom1.ZoomToReel(lng, lat, dCentrePourcentage, True, False)
                    MyZoom1.Dispose()
                ElseIf Op.Args("LONGITUDE").IsInit And Op.Args("LATITUDE").IsInit Then
                    Dim lng As Double = Op.Args("LONGITUDE").GetNumber(0)
                    Dim lat As Double = Op.Args("LATITUDE").GetNumber(0)
                    Dim MyZoom1 As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    MyZoom1.ZoomToReel(lng, lat, CInt(mCC.mCarte.ZoomFactor * 100), True, False)
                    MyZoom1.Dispose()
                ElseIf Op.Args("PCT").IsInit Then
                    'zoom ajusté sur la fenetre
                    Dim Centremetre As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(CDbl(mCC.mCarte.mWidth / 2), CDbl(mCC.mCarte.mHeight / 2))
                    ' The centre of the image, for example (400, 300) for an 800 by 600 map, is
                    ' turned into real coordinates and used as the zoom centre.
                    Dim CentreX As Double = Centremetre.X
                    Dim CentreY As Double = Centremetre.Y
                    Dim dCentrePourcentage As Integer = Op.Args("PCT").GetInteger(100)
                    Dim MyZoom1 As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    MyZoom1.ZoomToReel(CentreX, CentreY, dCentrePourcentage, False, False)
                    MyZoom1.Dispose()
                Else
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " + vbCrLf + _
                                       "ATTENTION:" + vbTab + "vous devez spécifier les arguments" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "X, Y, WIDTH et HEIGHT ou" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "SELECTION ou" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "CENTREX, CENTREY et PCT ou" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "CENTREX, CENTREY ou" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "LONGITUDE, LATITUDE et PCT" + vbCrLf + _
                                       "ATTENTION:" + vbTab + "LONGITUDE, LATITUDE")
                End If

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " + vbCrLf + "ATTENTION:" + vbTab + ex.Message)
            End Try
        End If

        If IsZoom Then
            ' Bounds with zero width or height are refused with a warning.
            If ReturnZoom.Width > 0 And ReturnZoom.Height > 0 Then
                Dim Myzoom As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                Myzoom.ZoomToPBox(ReturnZoom, True, False)
                Myzoom.Dispose()
                ' After a rectangle zoom, the control goes back to Normal mode.
                mCC.Mode = Fonctions.ModificationMode.Normal
            Else
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM")
            End If
        End If
    End Sub

    ''' <summary>
    ''' LABELCOUCHE sets the label of the current layer to TEXTE; without TEXTE the label becomes
    ''' empty.
    ''' </summary>
    Private Sub GestionLABELCOUCHE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                IA.LabelCouche = Op.Args("TEXTE").GetString("")

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option LABELCOUCHE, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' CALQUECOUCHE changes the drawing order and visibility of a bitmap layer (calque), named by
    ''' NOMCALQUE or else belonging to the current layer. POSITION moves the named layer in the
    ''' drawing order, clamped to the valid range. VISIBLE and NOTVISIBLE toggle it.
    ''' </summary>
    Private Sub GestionCALQUECOUCHE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        ' A current layer is needed only when NOMCALQUE is absent.
        If IA Is Nothing And Not Op.Args("NOMCALQUE").IsInit Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            If Op.Args("NOMCALQUE").IsInit Then
                ' Bitmap layers are looked up by upper-case name; an unknown name does nothing.
                Dim MyBMP As MyBMPCalque = mCC.mCarte.ListeBMP.Item(Op.Args("NOMCALQUE").GetString("").ToUpper)
                If Not MyBMP Is Nothing Then
                    If Op.Args("POSITION").IsInit Then
                        Dim position As Integer = Op.Args("POSITION").GetInteger(-1)
                        ' Clamping: a POSITION below 0 goes to 0 and one past the end goes to the
                        ' last slot, so with 5 layers POSITION 9 becomes 4.
                        If position > -1 And position < mCC.mCarte.ListeBMP.Count Then
                            mCC.mCarte.ListeBMP.InsertOrder(position, Op.Args("NOMCALQUE").GetString("").ToUpper)
                        ElseIf position <= -1 Then
                            mCC.mCarte.ListeBMP.InsertOrder(0, Op.Args("NOMCALQUE").GetString("").ToUpper)
                        ElseIf position >= mCC.mCarte.ListeBMP.Count Then
                            mCC.mCarte.ListeBMP.InsertOrder(mCC.mCarte.ListeBMP.Count - 1, Op.Args("NOMCALQUE").GetString("").ToUpper)
                        End If
                    End If

                    If Op.Args("OPACITE").IsInit Then
                        Dim opacite As Integer = Op.Args("OPACITE").GetInteger(0)
                    End If

                    If Op.Args("VISIBLE").IsInit Then
                        If Not MyBMP.Visible Then
                            'Opération qui par défaut fait qu'il y a redraw quand 
                            Dim FormerValue As Boolean = MyBMP.RedrawChanged
                            ' RedrawChanged is switched off around the change and restored
                            ' afterwards, and the final bitmap is recomposed once explicitly.
                            MyBMP.RedrawChanged = False
                            MyBMP.Visible = True
                            mCC.mCarte.RedrawBMPFinal()
                            MyBMP.RedrawChanged = FormerValue
                        End If
                    ElseIf Op.Args("NOTVISIBLE").IsInit Then
                        If MyBMP.Visible Then
                            'Opération qui par défaut fait qu'il y a redraw quand 
                            Dim FormerValue As Boolean = MyBMP.RedrawChanged
                            MyBMP.RedrawChanged = False
                            MyBMP.Visible = False
                            mCC.mCarte.RedrawBMPFinal()
                            MyBMP.RedrawChanged = FormerValue
                        End If
                    End If
                End If
            Else

                Try
                    ' In the current-layer branch, the bitmap layer is looked up by the layer
                    ' object, and POSITION is not used.
                    Dim MyBMP As MyBMPCalque = mCC.mCarte.ListeBMP.Item(IA)
                    If Not MyBMP Is Nothing Then
                        If Op.Args("VISIBLE").IsInit Then
                            If Not MyBMP.Visible Then
                                'Opération qui par défaut fait qu'il y a redraw quand 
                                Dim FormerValue As Boolean = MyBMP.RedrawChanged
                                MyBMP.RedrawChanged = False
                                MyBMP.Visible = True
                                mCC.mCarte.RedrawBMPFinal()
                                MyBMP.RedrawChanged = FormerValue
                            End If
                        ElseIf Op.Args("NOTVISIBLE").IsInit Then
                            If MyBMP.Visible Then
                                'Opération qui par défaut fait qu'il y a redraw quand 
                                Dim FormerValue As Boolean = MyBMP.RedrawChanged
                                MyBMP.RedrawChanged = False
                                MyBMP.Visible = False
                                mCC.mCarte.RedrawBMPFinal()
                                MyBMP.RedrawChanged = FormerValue
                            End If
                        End If
                    End If

                    If Op.IsMessages Then onInfoLog(Op.GetMessages)

                Catch errExp As MyErreurException
                    Throw errExp
                Catch attExp As MyAttentionException
                    Throw attExp
                Catch exp As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option CALQUECOUCHE, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' SETPLAGEZOOM sets the zoom range within which a layer is shown, either for the raster group
    ''' NOMCOUCHE or for the current layer. INF defaults to 0 and SUP to 10000000.
    ''' </summary>
    Private Sub GestionSETPLAGEZOOM(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        If IA Is Nothing And Not Op.Args("NOMCOUCHE").IsInit Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim inf As Integer = Op.Args("INF").GetInteger(0)
                Dim sup As Integer = Op.Args("SUP").GetInteger(10000000)
                If Op.Args("NOMCOUCHE").IsInit Then
                    If mCC.mCarte.mRasters.CleExiste(Op.Args("NOMCOUCHE").GetString("")) Then
                        Dim MyRasters As MyRasters = mCC.mCarte.mRasters(Op.Args("NOMCOUCHE").GetString(""))
                        ' Raster groups store the limits divided by 100, while the current-layer
                        ' branch stores them as given. INF 50 and SUP 400 give 0.5 and 4 on a
                        ' raster group, but 50 and 400 on a layer.
                        MyRasters.ZoomLimiteInf = inf / 100
                        MyRasters.ZoomLimiteSup = sup / 100
                    Else
                        onInfoLogATTENTION("La couche de rasters " + Op.Args("NOMCOUCHE").GetString("") + " n'existe pas. Option SETPLAGEZOOM")
                    End If
                Else
                    IA.ZoomLimiteInf = inf
                    IA.ZoomLimiteSup = sup
                End If

                If Op.IsMessages Then onInfoLog(Op.GetMessages)

            Catch errExp As MyErreurException
                Throw errExp
            Catch attExp As MyAttentionException
                Throw attExp
            Catch exp As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETPLAGEZOOM, " + vbCrLf + "ATTENTION:" + vbTab + exp.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Gestion des Encarts"
    ''' <summary>
    ''' ENCART creates or updates the inset whose label is ID. It sets the inset's scale ratio, its
    ''' centre (map, screen or longitude/latitude coordinates), screen bounds, caption, masks, shape
    ''' and anchor. A new inset starts from the properties of the last one in the list. Without ID,
    ''' only a warning is logged.
    ''' </summary>
    Private Sub GestionENCART(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        End If

        Dim AM As MyEncarts = mCC.mCarte.mEncart
        If Op.Args("ID").IsInit Then
            Dim AME As New MyEncart
            ' Insets are matched by label, so ID works as their key.
            If AM.LibelleExiste(Op.Args("ID").GetString("")) Then
                AME = AM.ItemByLibelle(Op.Args("ID").GetString(""))
            Else
                AME = New MyEncart
                If AM.Count > 0 Then
                    ' The last inset's properties seed the new one, so consecutive insets share a
                    ' style unless arguments override it.
                    Dim AME1 As MyEncart = AM.Item(AM.Count - 1)
                    AME.GetProprietesFrom(AME1)
                End If
            End If

            ' The inset is linked to the current map before any coordinate conversion.
            AME.oC = mCC.mCarte

            AME.mLibelle = Op.Args("ID").GetString("")
            ' The caption defaults to the label only while it is still empty.
            If AME.mTexte.MacroTexte = "" Then AME.mTexte.MacroTexte = AME.mLibelle
            AME.mRapport = Op.Args("RAPPORT").GetNumber(AME.mRapport)
            ' Each missing argument keeps the current value. CENTREX and CENTREY are read in map
            ' coordinates unless ISECRAN or ISLONGLAT says otherwise.
            AME.Centre = New MyTriPoint(Op.Args("CENTREX").GetNumber(AME.Centre.X), Op.Args("CENTREY").GetNumber(AME.Centre.Y))
            If Op.Args("ISECRAN").IsInit Then
                ' With ISECRAN, the centre was given in picture-box pixels and is converted to
                ' real coordinates.
                AME.Centre = mCC.mCarte.GetReelCoordonneesFromPTPBox(AME.Centre.ToPointF)
            ElseIf Op.Args("ISLONGLAT").IsInit Then
                If Not mCC.mCarte.mProjection Is Nothing Then
                    'on remet la projection à la bonne unité
                    AME.Centre = MyDISTANCE.ConversionDistancesSortie(AME.Centre, mCC.mCarte.mProjection.Unite)
                    'on dé-projette pour remetre le centre là où il est en planisphère
                    Dim MyProjT As New MyProjectionTransform
                    Dim ProjCarte As IProjection = mCC.mCarte.mProjection
                    Dim ProjlngLat As IProjection
                    ' The source projection is ID 1000 from the projection table, set to decimal
                    ' degrees; the destination is the map's projection.
                    ProjlngLat = Declarations.Projections.ProjByID(1000)
                    ProjlngLat.TypeCoord = IProjection.TypeCoordonnees.DEGRE_DECIMAL
                    MyProjT.ProjectionSource = ProjlngLat
                    MyProjT.ProjectionDestination = ProjCarte
                    Try
                        ' A failed transformation warns and ends the option without adding or
                        ' redrawing the inset.
                        AME.Centre = MyProjT.Transform(AME.Centre)
                    Catch ex As Exception
                        onInfoLogATTENTION("Un problème de conversion Longitude / Latitude est survenu, vérifiez les valeurs saisies pour les arguments CENTREX et CENTREY de l'option SETENCART.")
                        Exit Sub
                    End Try
                Else
                    onInfoLogATTENTION("Aucune projection n'est définie, vous ne pouvez pas utiliser les coordonnées Longitude / Latitude de l'option SETENCART.")
                    Exit Sub
                End If

            End If

            ' Screen bounds are integers; each missing argument keeps the current value, converted
            ' by CInt.
            AME.ScreenBounds = New MyRectangleF(Op.Args("X").GetInteger(CInt(AME.ScreenBounds.X)), Op.Args("Y").GetInteger(CInt(AME.ScreenBounds.Y)), Op.Args("WIDTH").GetInteger(CInt(AME.ScreenBounds.Width)), Op.Args("HEIGHT").GetInteger(CInt(AME.ScreenBounds.Height)))
            If Op.Args("TEXTE").IsInit Then
                AME.mTexte.GetProprietesFromOpen(New MyTexteSimple(Op.Args("ID").GetString("TEXTE")))
            End If
            ' LIBELLE overrides the caption text set above.
            AME.mTexte.MacroTexte = Op.Args("LIBELLE").GetString(AME.mTexte.MacroTexte)
            AME.IsBackOrigine = Op.Args("ISMASQUEORIGINE").IsInit
            AME.IsBackEncart = Op.Args("ISMASQUEDESTINATION").IsInit
            ' The shape is reset to Rectangle on every call, so ISELLIPSE must be repeated to keep
            ' an ellipse.
            AME.Forme = MyEncart.TypeBackground.Rectangle
            If Op.Args("ISELLIPSE").IsInit Then
                AME.Forme = MyEncart.TypeBackground.Ellipse
            End If
            ' Masks are read from MASQUEORIGINE- and MASQUEDESTINATION-prefixed arguments. Like
            ' the shape, the two IS flags above are reset on every call.
            AME.BackOrigine = MyPathBackground.GetFromOption(Op, "MASQUEORIGINE", AME.BackOrigine, True)
            AME.BackEncart = MyPathBackground.GetFromOption(Op, "MASQUEDESTINATION", AME.BackEncart, True)

            If Op.Args("ANCRE").IsInit Then
                If Not System.Enum.TryParse(Of Base.Divers.AncreEnum)(Op.Args("ANCRE").GetString("Flottant"), AME.Ancre) Then
                    onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option ENCART")
                    onInfoLogATTENTION("La valeur " + AME.Ancre.ToString + " a été utilisée")
                End If
            End If

            ' Only a new label is added; an existing inset was edited in place.
            If Not AM.LibelleExiste(AME.mLibelle) Then
                AM.Add(AME)
            End If
            ' The inset is redrawn right away, even when NOREDRAW was given.
            AME.Redraw()
        Else
            onInfoLogATTENTION("Vous devez définir l'argument ID avec l'option SETENCART.")
        End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Finds the layer named by the first present argument among CARTE, POLYGONE, RESEAU, POINT,
    ''' FLUX and CERCLE, in that order, upper-casing the name before the lookup. No argument means
    ''' the whole map. A lookup that gives Nothing makes the function return Nothing.
    ''' </summary>
    Private Function GetIAttributable(ByVal Op As MyOption) As Base.Divers.IAttributable

        If Op.Args("CARTE").IsInit Then
            Return mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim o As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim o As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("POINT").IsInit Then
            Dim o As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("FLUX").IsInit Then
            Dim o As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("CERCLE").IsInit Then
            Dim o As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        Else
            Return mCC.mCarte
        End If
        ' Reached only after a layer lookup gave Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as GetIAttributable, for a label target, but only the CERCLE name is
    ''' upper-cased; the other names are looked up as typed.
    ''' </summary>
    Private Function GetIEtiquettable(ByVal Op As MyOption) As Base.Divers.IEtiquettable

        If Op.Args("CARTE").IsInit Then
            Return mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim o As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString(""))
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim o As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString(""))
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("POINT").IsInit Then
            Dim o As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString(""))
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("FLUX").IsInit Then
            Dim o As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").GetString(""))
            If Not o Is Nothing Then
                Return o
            End If
        ElseIf Op.Args("CERCLE").IsInit Then
            Dim o As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString("").ToUpper)
            If Not o Is Nothing Then
                Return o
            End If
        Else
            Return mCC.mCarte
        End If
        Return Nothing
    End Function


#End Region
#Region "Gestion des Logs"

    ''' <summary>
    ''' Raises CarteProducted for the given control.
    ''' </summary>
    Protected Sub onCarteProducted_(ByVal GR As CartesControl)
        RaiseEvent CarteProducted(GR)
    End Sub
    
    ''' <summary>
    ''' Prefixes warnings with ATTENTION and a tab, the same layout the exception classes use.
    ''' </summary>
    Protected Sub onInfoLogATTENTION(ByVal Info As String)
        RaiseEvent InfoLog("ATTENTION:" + vbTab + Info)
    End Sub
    
    ''' <summary>
    ''' NOTE prefix for success messages such as completed exports.
    ''' </summary>
    Protected Sub onInfoLogNOTE(ByVal Info As String)
        RaiseEvent InfoLog("NOTE:" + vbTab + Info)
    End Sub
    
    ''' <summary>
    ''' Raw log line; messages from the exception classes already carry their own prefix and pass
    ''' through here.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    ''' <summary>
    ''' Hands code to the host through the Compile event. LISTECOUCHES, SCHEMACOULEURS and
    ''' SCHEMAPUCES send %Let statements this way, and SAUVER sends the sort procedure.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    ''' <summary>
    ''' Progress relay used as the handler of the reduction's AffichePanel event; it forwards to the
    ''' control for its current map, in Normal panel mode.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
        mCC.onAffichePanel(mCC.Carte, Index, Info, Base.Divers.ModeDonneesPanel.Normal)
    End Sub
    ''' <summary>
    ''' Disposes the map first, then the control; mCC and its map must not be Nothing when this
    ''' runs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mCC.mCarte.Dispose()
        mCC.Dispose()
    End Sub

#End Region

End Class
End Namespace
