' Runs a RAPPORTSTAT procedure script against the statistical reports of the open map or of one of
' its layers. SetProcOptions walks the options in execution order, and ExecuteOption sends each
' one to a handler chosen by its name prefix. The handlers share three pieces of state across
' calls: the target IR, the current report Rapp, and the redraw flag IsRedessine. RAPPORT or OUVRE
' must come before any option that needs Rapp, and a target must be chosen before VAR. Errors stop
' the run after a redraw, warnings are logged and skipped, and at the end the report's statistics
' are rebuilt and the map is redrawn.
Imports Selrazo.Carte.Couches.Rapports
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports System.IO

Namespace Procedures

    Partial Public Class ClasseProcRAPPORTSTAT

        Public Delegate Sub InfologEventHandler(ByVal Info As String)

        ''' <summary>
        ''' Receives every log line, including the empty strings that SetProcOptions sends as
        ''' spacing around its start and end notes.
        ''' </summary>
        Public Event Infolog As InfologEventHandler

        ''' <summary>
        ''' Holds the map (mCarte), which is the default target for reports and the source of layers
        ''' for SELECT and OUVRE.
        ''' </summary>
        Private mCC As CartesControl
        Private ID As String

        ''' <summary>
        ''' Target whose RapportStatistiques and TableSELRAZO are used. SELECT and OUVRE set it, and
        ''' RAPPORT and CLEARALL fall back to the map when it is Nothing. SetProcOptions does not
        ''' reset it, so it carries over between calls.
        ''' </summary>
        Private IR As IRapportable
        ''' <summary>
        ''' Current report edited by ITEM, POSITION, GRAPHIQUE, GRAPHPARAMS, BACKGROUND, BORDER, VAR
        ''' and SAUVER. Each of those throws an error while it is Nothing.
        ''' </summary>
        Private Rapp As MyRapportStatistique
        Private Var As MyVariable
        ''' <summary>
        ''' Cleared by NOREDRAW. While it is False, neither the error paths nor the end of
        ''' SetProcOptions redraw the map.
        ''' </summary>
        Private IsRedessine As Boolean = True

        Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        ''' <summary>
        ''' Exécute une <see cref="MyProc"/>
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim mDateDebut As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc RAPPORTSTAT, " & mDateDebut.ToLongDateString() & " " & mDateDebut.ToLongTimeString())
            onInfoLog("")

            ' Options run strictly in execution order, from 1 to the count of execution lines, so
            ' a RAPPORT placed after an ITEM leaves that ITEM without a report.
            For Index As Integer = 1 To P.GetNbLignesMultipleExecution()
                Dim Op As MyOption = P.GetItemByExecutionOrder(Index)
                Try
                    ExecuteOption(Op)
                Catch ex As MyErreurException
                    If mCC.mCarte IsNot Nothing Then
                        If IsRedessine Then mCC.mCarte.ReDraw()
                    End If
                    Throw New InvalidCastException(ex.Message)
                Catch ex As MyAttentionException
                    onInfoLog(ex.Message)
                Catch ex As Exception
                    If mCC.mCarte IsNot Nothing Then
                        If IsRedessine Then mCC.mCarte.ReDraw()
                    End If
                    Throw New InvalidCastException(ex.Message)
                End Try
            Next
            '---- On regénère un rapport éventuellement chargé
            If mCC.mCarte IsNot Nothing Then
                If Rapp IsNot Nothing Then
                    ' Statistics are rebuilt only when VAR has set a variable and the report's
                    ' data file still exists on disk. Both conditions are evaluated, because And
                    ' does not short-circuit.
                    If Not Rapp.Var = "" And IO.File.Exists(Rapp.Fichier) Then Rapp.mGraphs.SetStat(Rapp.Stat, True)
                End If
                If IsRedessine Then mCC.mCarte.ReDraw()
            End If
            Dim mDateFin As Date = DateTime.Now
            Dim mDureeTotale As TimeSpan = mDateFin.Subtract(mDateDebut)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc RAPPORTSTAT, le traitement a pris : " & Fonctions.FormatIntervalTemps(mDureeTotale))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' An uninitialised option is a blocking error. An option whose name matches none of the
        ''' prefixes is silently ignored. Matching uses StartsWith, so an option named ITEMS would
        ''' still reach GestionITEM.
        ''' </summary>
        Private Sub ExecuteOption(ByVal Op As Selrazo.Config.MyOption)
            If Not Op.IsInit Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
            If Op.Nom.StartsWith("RAPPORT") Then
                GestionRAPPORT(Op)
            ElseIf Op.Nom.StartsWith("SELECT") Then
                GestionSELECT(Op)
            ElseIf Op.Nom.StartsWith("ITEM") Then
                GestionITEM(Op)
            ElseIf Op.Nom.StartsWith("OUVRE") Then
                GestionOUVRE(Op)
            ElseIf Op.Nom.StartsWith("SAUVER") Then
                GestionSAUVER(Op)
            ElseIf Op.Nom.StartsWith("VAR") Then
                GestionVAR(Op)
            ElseIf Op.Nom.StartsWith("BACKGROUND") Then
                GestionBACKGROUND(Op)
            ElseIf Op.Nom.StartsWith("BORDER") Then
                GestionBORDER(Op)
            ElseIf Op.Nom.StartsWith("POSITION") Then
                GestionPOSITION(Op)
            ElseIf Op.Nom.StartsWith("NOREDRAW") Then
                GestionNOREDRAW(Op)
            ElseIf Op.Nom.StartsWith("CLEARALL") Then
                GestionCLEARALL(Op)
            ElseIf Op.Nom.StartsWith("GRAPHIQUE") Then
                GestionGRAPHIQUE(Op)
            ElseIf Op.Nom.StartsWith("GRAPHPARAMS") Then
                GestionGRAPHPARAMS(Op)
            End If
        End Sub

        Private Sub GestionGRAPHPARAMS(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            ' NBCLASSES keeps the current class count when it is absent.
            Rapp.mGraphs.mParams.NbClasses = Op.Args("NBCLASSES").GetInteger(Rapp.mGraphs.mParams.NbClasses)
            ' ISTRANSPARENT and ISTEXT are presence flags. Every GRAPHPARAMS rewrites them, so
            ' leaving one out turns it off.
            Rapp.mGraphs.mParams.IsCouleurTransparent = Op.Args("ISTRANSPARENT").IsInit
            Rapp.mGraphs.mParams.IsText = Op.Args("ISTEXT").IsInit
            If Op.Args("ISTEXT").IsInit Then
                Dim f As Font
                Dim nomPolice As String = Op.Args("NOMPOLICE").GetString(Rapp.mGraphs.mParams.F.Name)
                ' The font size goes through CInt, which uses banker's rounding. A current size of
                ' 8.5 becomes 8, and 9.5 becomes 10.
                Dim nomSize As Integer = Op.Args("TAILLEPOLICE").GetInteger(CInt(Rapp.mGraphs.mParams.F.Size))
                Dim nomStyle As FontStyle = Op.Args("STYLEPOLICE").GetStylePolice(Rapp.mGraphs.mParams.F.Style)
                ' The font, number format and text colour are rebuilt only when ISTEXT is given.
                ' Each argument that is left out keeps the current value.
                f = New System.Drawing.Font(nomPolice, nomSize, nomStyle)
                Rapp.mGraphs.mParams.F = f
                Rapp.mGraphs.mParams.FormatValeur = Op.Args("FORMAT").GetString(Rapp.mGraphs.mParams.FormatValeur)
                Rapp.mGraphs.mParams.CouleurPolice = Op.Args("COLORTEXT").GetColor(Rapp.mGraphs.mParams.CouleurPolice)
            End If
            If Op.Args("LISTEHREF").IsInit Then
                ' Commas are stored as semicolons. For example, LISTEHREF = 1,2,3 is stored as
                ' 1;2;3.
                Rapp.mGraphs.mParams.ListeHRef = Op.Args("LISTEHREF").GetString(Rapp.mGraphs.mParams.ListeHRef).Replace(",", ";")
            End If
        End Sub

        ''' <summary>
        ''' RAPPORT AJOUTER [ID = name] makes a new report on the target (the map when no SELECT
        ''' ran) and opens it; an existing ID is opened instead; RAPPORT SUPPRIMER ID = name removes
        ''' one. A new report without ID takes the first free name "Rapport n".
        ''' </summary>
        Private Sub GestionRAPPORT(ByVal Op As Selrazo.Config.MyOption)
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas créer de rapport.", Op)
            ' Without a prior SELECT or OUVRE, reports go on the map.
            If IR Is Nothing Then IR = mCC.mCarte
            Dim Nom As String = Op.Args("ID").GetString("")
            If Op.Args("SUPPRIMER").IsInit Then
                IR.RapportStatistiques.Remove(Nom)
                ' The current report is cleared whichever ID was removed, so a RAPPORT AJOUTER is
                ' needed before further edits.
                Rapp = Nothing
                Exit Sub
            End If
            If Nom <> "" AndAlso IR.RapportStatistiques.RapportExiste(Nom) Then
                Rapp = IR.RapportStatistiques(Nom)
            Else
                If Nom = "" Then
                    Dim n As Integer = 1
                    ' Probes names upward from 1. If "Rapport 1" and "Rapport 2" exist, the loop
                    ' stops at n = 3.
                    While IR.RapportStatistiques.RapportExiste("Rapport " & n.ToString)
                        n += 1
                    End While
                    Nom = "Rapport " & n.ToString
                End If
                Rapp = New MyRapportStatistique
                Rapp.ID = Nom
                IR.RapportStatistiques.Add(Rapp)
            End If
        End Sub

        ''' <summary>
        ''' ITEM AJOUTER ID = name TEXTE = '...' with the colour, font, offset X Y from the report
        ''' centre, anchor and background of the text; an existing ID is changed, ITEM SUPPRIMER ID
        ''' = name removes it. Arguments left out keep the item's values.
        ''' </summary>
        Private Sub GestionITEM(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            Dim Nom As String = Op.Args("ID").GetString("")
            If Op.Args("SUPPRIMER").IsInit Then
                Rapp.Items.Remove(Nom)
                Exit Sub
            End If
            Dim It As MyRapportStatistique.MyItem
            If Nom <> "" AndAlso Rapp.Items.ItemExiste(Nom) Then
                It = Rapp.Items(Nom)
            Else
                It = New MyRapportStatistique.MyItem
                ' An unnamed item takes its number from the item count. With 2 items, the new one
                ' is "Item 3".
                It.ID = If(Nom = "", "Item " & (Rapp.Items.Count + 1).ToString, Nom)
                Rapp.Items.Add(It)
            End If
            ' TEXTE is applied only when present, so changing only the style of an existing item
            ' keeps its text.
            If Op.Args("TEXTE").IsInit Then It.MacroTexte = Op.Args("TEXTE").GetString("")
            It.ColNom = Op.Args("TEXTCOLOR").GetColor(It.ColNom)
            ' A new Font is always built, but each part defaults to the item's current font. The
            ' size comes from GetNumber and is converted to Single, so fractional sizes are kept.
            It.F = New Font(Op.Args("NOMPOLICE").GetString(It.F.Name), CSng(Op.Args("TAILLEPOLICE").GetNumber(It.F.Size)), Op.Args("STYLEPOLICE").GetStylePolice(It.F.Style))
            It.Relative = New Point(Op.Args("X").GetInteger(It.Relative.X), Op.Args("Y").GetInteger(It.Relative.Y))
            ' The anchor name is matched ignoring case. The TryParse result is not checked, and on
            ' failure TryParse writes the enum's default value into the anchor.
            If Op.Args("ANCRAGE").IsInit Then [Enum].TryParse(Op.Args("ANCRAGE").GetString(""), True, It.mTypPositionRelative)
            ' The background is read from the same option's arguments, starting from the item's
            ' current background.
            It.mBack = MyBackground.GetFromOption(Op, It.mBack, True)
        End Sub

        ''' <summary>
        ''' POSITION X = Y = WIDTH = HEIGHT = : the centre and size of the report panel.
        ''' </summary>
        Private Sub GestionPOSITION(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            ' Each of X, Y, WIDTH and HEIGHT that is left out keeps the report's current value, so
            ' a single coordinate can be moved on its own.
            Rapp.Position = New Point(Op.Args("X").GetInteger(Rapp.Position.X), Op.Args("Y").GetInteger(Rapp.Position.Y))
            Rapp.Size = New Size(Op.Args("WIDTH").GetInteger(Rapp.Size.Width), Op.Args("HEIGHT").GetInteger(Rapp.Size.Height))
        End Sub

        ''' <summary>
        ''' GRAPHIQUE HISTOGRAMME | REPARTITION | MOUSTACHE X = Y = WIDTH = HEIGHT = : shows that
        ''' chart of the report at the offset X Y from its centre, at the given size.
        ''' </summary>
        Private Sub GestionGRAPHIQUE(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            Dim G As MyRapportBoxPlot = Rapp.mGraphs
            ' Only the first kind present is applied, checked in the order HISTOGRAMME,
            ' REPARTITION, MOUSTACHE. The chart's flag is set to True and is never cleared here.
            If Op.Args("HISTOGRAMME").IsInit Then
                Rapp.IsHisto = True
                G.CentreHisto = New Point(Op.Args("X").GetInteger(G.CentreHisto.X), Op.Args("Y").GetInteger(G.CentreHisto.Y))
                G.SizeHisto = New Size(Op.Args("WIDTH").GetInteger(G.SizeHisto.Width), Op.Args("HEIGHT").GetInteger(G.SizeHisto.Height))
            ElseIf Op.Args("REPARTITION").IsInit Then
                Rapp.IsRepart = True
                G.CentreRepart = New Point(Op.Args("X").GetInteger(G.CentreRepart.X), Op.Args("Y").GetInteger(G.CentreRepart.Y))
                G.SizeRepart = New Size(Op.Args("WIDTH").GetInteger(G.SizeRepart.Width), Op.Args("HEIGHT").GetInteger(G.SizeRepart.Height))
            ElseIf Op.Args("MOUSTACHE").IsInit Then
                Rapp.IsMoustache = True
                G.CentreMoustache = New Point(Op.Args("X").GetInteger(G.CentreMoustache.X), Op.Args("Y").GetInteger(G.CentreMoustache.Y))
                G.SizeMoustache = New Size(Op.Args("WIDTH").GetInteger(G.SizeMoustache.Width), Op.Args("HEIGHT").GetInteger(G.SizeMoustache.Height))
            Else
                ' A warning rather than an error, so the rest of the script still runs.
                Throw New MyAttentionException("L'option GRAPHIQUE attend HISTOGRAMME, REPARTITION ou MOUSTACHE.", Op)
            End If
        End Sub

        Private Sub GestionNOREDRAW(ByVal Op As Selrazo.Config.MyOption)
            If Not Op.IsInit Then Exit Sub
            ' Only redraws inside SetProcOptions are turned off, and nothing in this class turns
            ' them back on.
            IsRedessine = False
        End Sub

        Private Sub GestionCLEARALL(ByVal Op As Selrazo.Config.MyOption)
            If Not Op.IsInit Then Exit Sub
            If IR Is Nothing Then IR = mCC.mCarte
            ' Removes every report from the target, which is the map when no SELECT or OUVRE ran
            ' before.
            IR.RapportStatistiques.Clear()
        End Sub

        Private Sub GestionBACKGROUND(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            Try
                ' Builds a fresh interior from the option's arguments, using the defaults in
                ' GetBackGroundInterieur, and copies its properties into the report background.
                Rapp.mBackground.Interieur.GetProprietesFromBackground(GetBackGroundInterieur(Op))
            Catch ex As Exception
                ' Any failure while building or copying is logged as a warning, and the report
                ' keeps its previous interior.
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option BACKGROUND, " & vbNewLine & _
                   "ATTENTION:" & vbTab & ex.Message)
            End Try
        End Sub

        Private Sub GestionBORDER(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            Try
                Dim B As MyBord = GetBackGroundBord(Op, "")
                ' IsBord is copied on its own before the other border properties are copied from
                ' B.
                Rapp.mBackground.Bord.IsBord = B.IsBord
                Rapp.mBackground.Bord.GetProprietesFromBord(B)
            Catch ex As Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option BORDER, " & vbNewLine & _
                   "ATTENTION:" & vbTab & ex.Message)
            End Try
        End Sub

        Private Sub GestionVAR(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            ' A SELECT naming an unknown layer leaves IR at Nothing, which stops the run here.
            If IR Is Nothing Then Throw New MyErreurException("Aucune couche n'est sélectionnée.", Op)
            ' The variable name is the option's own value, not a named argument, and it is looked
            ' up in the target's attribute table.
            Var = IR.TableSELRAZO.VariablesAttributs().Variable(Op.GetString(""))
            If Var Is Nothing Then Throw New MyErreurException("La variable " & Op.GetString("") & " n'appartient pas à la table d'attributs.", Op)
            '---- Mise à jour des variable du rapport
            Rapp.Fichier = IR.TableSELRAZO.Fichier
            Rapp.Var = Var.Nom
            Rapp.SetStat()
        End Sub

        Private Sub GestionOUVRE(ByVal Op As Selrazo.Config.MyOption)
            ' Mise à jour de la CoucheFactory contenant la proc
            If Op.Args("CARTE").IsInit Then
                IR = mCC.mCarte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim P As Couches.MyPolygones = mCC.mCarte.mListeCouches.Item(Op.Args("POLYGONE").Texte)
                If P IsNot Nothing Then IR = P
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim R As Couches.MyReseaux = mCC.mCarte.mListeCouches.Item(Op.Args("RESEAU").Texte)
                If R IsNot Nothing Then IR = R
            ElseIf Op.Args("POINT").IsInit Then
                Dim V As Couches.MyVilles = mCC.mCarte.mListeCouches.Item(Op.Args("POINT").Texte)
                If V IsNot Nothing Then IR = V
            ElseIf Op.Args("FLUX").IsInit Then
                Dim V As Couches.MyFlux = mCC.mCarte.mListeCouches.Item(Op.Args("FLUX").Texte)
                If V IsNot Nothing Then IR = V
            Else
                IR = mCC.mCarte
            End If
            '---- Chargement d'un rapport depuis un fichier
            If Not Op.Args("ID").IsInit Then Throw New MyErreurException("L'argument ID est requis pour l'option OUVRE.", Op)
            Dim mArg As Selrazo.Config.MyArg = Op.Args("FICHIER")
            If mArg.IsInit Then
                ' The file name is resolved with the "rapp" extension before its existence is
                ' checked.
                Dim mNomFichierRapp As String = Selrazo.Config.Fonctions.RenvoiFichier(mArg.GetString(""), "rapp", False)
                If Not IO.File.Exists(mNomFichierRapp) Then Throw New MyErreurException("Le rapport " & mArg.GetString("") & " n'existe pas.", Op)
                Rapp = Selrazo.Carte.Serialisation.MyOuverture.LoadRAPPORT(mNomFichierRapp)
                If Rapp Is Nothing Then Throw New MyErreurException("Le rapport " & mNomFichierRapp & " n'est pas un rapport statistique valide.", Op)
                ' The loaded report takes the ID argument as its name, replacing the one in the
                ' file. It is then added to the target and becomes the current report.
                Rapp.ID = Op.Args("ID").GetString("")
                IR.RapportStatistiques.Add(Rapp)
            End If
        End Sub

        Private Sub GestionSAUVER(ByVal Op As Selrazo.Config.MyOption)
            If Rapp Is Nothing Then Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
            Dim mArg As Selrazo.Config.MyArg = Op.Args("FICHIER")
            ' Without FICHIER nothing is saved and no message is logged.
            If mArg.IsInit Then
                Dim mNomFichierRapp As String = Selrazo.Config.Fonctions.RenvoiFichier(mArg.GetString(""), "rapp", False)
                MyOuverture.SaveRAPPORT(Rapp, mNomFichierRapp)
            End If
        End Sub

        Private Sub GestionSELECT(ByVal Op As Selrazo.Config.MyOption)
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
            ' An unknown layer name sets IR to Nothing, and a later VAR reports that no layer is
            ' selected.
            IR = GetIRapportable(Op)
        End Sub

        ''' <summary>
        ''' CARTE, or no layer argument at all, gives the map. A named layer that is not found gives
        ''' Nothing.
        ''' </summary>
        Private Function GetIRapportable(ByVal Op As Selrazo.Config.MyOption) As IRapportable
            If Op.Args("CARTE").IsInit Then
                Return mCC.mCarte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim P As Couches.MyPolygones = mCC.mCarte.mListeCouches.Item(Op.Args("POLYGONE").Texte)
                If P IsNot Nothing Then Return P
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim R As Couches.MyReseaux = mCC.mCarte.mListeCouches.Item(Op.Args("RESEAU").Texte)
                If R IsNot Nothing Then Return R
            ElseIf Op.Args("POINT").IsInit Then
                Dim V As Couches.MyVilles = mCC.mCarte.mListeCouches.Item(Op.Args("POINT").Texte)
                If V IsNot Nothing Then Return V
            ElseIf Op.Args("FLUX").IsInit Then
                Dim V As Couches.MyFlux = mCC.mCarte.mListeCouches.Item(Op.Args("FLUX").Texte)
                If V IsNot Nothing Then Return V
            Else
                Return mCC.mCarte
            End If
            Return Nothing
        End Function

        Private Function GetBackGroundInterieur(ByVal Op As Selrazo.Config.MyOption) As Selrazo.Utilities.Dessin.MyInterieur
            Dim i As New Selrazo.Utilities.Dessin.MyInterieur
            Try
                ' DEGRADE is parsed by name against Fonctions.TypeDegrade and case-sensitively,
                ' then cast to IInterieur.TypeDegrade. A missing or unknown value gives Aucun.
                i.BackDegrade = CType(System.Enum.Parse(GetType(Fonctions.TypeDegrade), Op.Args("DEGRADE").Texte), Selrazo.Config.IInterieur.TypeDegrade)
            Catch ex As Exception
                i.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Aucun
            End Try
            ' Defaults when arguments are absent: BackwardDiagonal hatching, white and
            ' LightSkyBlue colours, and opacity 100.
            i.TypeHachure = Op.Args("STYLEHACHURE").GetStyleHachure(HatchStyle.BackwardDiagonal)
            i.Col1 = Op.Args("COLOR1").GetColor(Color.White)
            i.Col2 = Op.Args("COLOR2").GetColor(Color.LightSkyBlue)
            ' The fill stays on unless ISVIDE is present. Gradient and hatching are on only when
            ' their flags are given.
            i.IsBack = Not (Op.Args("ISVIDE").IsInit)
            i.IsDegrade = Op.Args("ISDEGRADE").IsInit
            i.IsHachure = Op.Args("ISHACHURE").IsInit
            i.Opacite = Op.Args("OPACITE").GetInteger(100)
            Return i
        End Function

        Private Function GetBackGroundBord(ByVal Op As Selrazo.Config.MyOption) As Selrazo.Utilities.Dessin.MyBord
            Return GetBackGroundBord(Op, "")
        End Function

        ''' <summary>
        ''' Prefix lets one option carry several borders. For example, with prefix "B" the first
        ''' width is read from BWIDTH1.
        ''' </summary>
        Private Function GetBackGroundBord(ByVal Op As Selrazo.Config.MyOption, ByVal Prefix As String) As Selrazo.Utilities.Dessin.MyBord
            Dim B As New Selrazo.Utilities.Dessin.MyBord
            Try
                ' A missing or unknown TYPE gives the default border type.
                B.mType = CType(System.Enum.Parse(GetType(Selrazo.Config.IBord.TypeBordure), Op.Args(Prefix & "TYPE").Texte), Selrazo.Config.IBord.TypeBordure)
            Catch ex As Exception
                B.mType = Selrazo.Config.IBord.TypeBordure.Defaut
            End Try
            ' Defaults: widths 1, black and gold colours, spacings 2, dot length 4, and opacity
            ' 100.
            B.DWidth1 = Op.Args(Prefix & "WIDTH1").GetInteger(1)
            B.DWidth2 = Op.Args(Prefix & "WIDTH2").GetInteger(1)
            B.Color1 = Op.Args(Prefix & "COLOR1").GetColor(Color.Black)
            B.Color2 = Op.Args(Prefix & "COLOR2").GetColor(Color.Gold)
            B.Espace1 = Op.Args(Prefix & "ESPACE1").GetInteger(2)
            B.Espace2 = Op.Args(Prefix & "ESPACE2").GetInteger(2)
            B.EspaceDot = Op.Args(Prefix & "ESPACEDOT").GetInteger(2)
            B.IsBord = Op.Args("ISBORD").IsInit
            B.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(100)
            B.LongueurDot = Op.Args(Prefix & "LONGDOT").GetInteger(4)
            Return B
        End Function

        Protected Sub onInfoLog(ByVal Info As String)
            ' Does nothing when no handler is attached to Infolog.
            RaiseEvent Infolog(Info)
        End Sub

        ''' <summary>
        ''' Blocking error. The overload that takes an option prefixes the message with the option
        ''' name and a note that processing stops, and SetProcOptions turns it into an
        ''' InvalidCastException after a redraw.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Selrazo.Config.MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & _
                           "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Non-blocking warning. The overload that takes an option formats the message so it can be
        ''' logged as-is, and SetProcOptions logs it and continues with the next option.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Selrazo.Config.MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & _
                           "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class


    End Class

End Namespace
