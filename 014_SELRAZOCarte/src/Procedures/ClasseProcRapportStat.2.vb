' Runs a script of report options against the map held by a CartesControl. SetProcOptions walks
' the options in execution order and hands each one to ExecuteOption, which dispatches by
' option-name prefix to a Gestion handler. The handlers share state across calls: the selected
' layer IR, the open report Rapp, the chosen variable Var and the redraw flag IsRedessine. Order
' matters because SELECT or OUVRE must set IR, and OUVRE must load Rapp, before VAR, BACKGROUND,
' BORDER, GRAPHPARAMS or SAUVER can work on them. Two private exception types let a handler either
' stop the run or only log a warning.
Imports System.Text
Imports SELRAZO.Carte.Base
Imports SELRAZO.Config

Imports SELRAZO.Carte.Outils
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Potentiels
Imports System.Drawing
Imports System.Windows.Forms
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Stat
Imports System.IO
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Divers
Imports SELRAZO.Carte.Outils.Fonctions
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Stat.Fonctions
Imports SELRAZO.Carte.Procedures
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Base.Outils
Imports SELRAZO.Data
Imports SELRAZO.Geocodage
Imports SELRAZO.Geocodage.Gestion
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Stat
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Utilities

Namespace Procedures


Partial Public Class ClasseProcRAPPORTSTAT

    ''' <summary>
    ''' Thrown for failures that stop the whole run; SetProcOptions turns it into an
    ''' InvalidCastException carrying the same message.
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
        ''' Builds a two-line message, each line tagged "ERREUR:" and a tab, naming the option and
        ''' saying processing stops.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Caught by SetProcOptions, which only logs its message and goes on with the next option.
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
        ''' Same two-line layout as the error variant, tagged "ATTENTION:" and saying processing
        ''' continues.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class


    ''' <summary>
    ''' The control gives access to the current map through mCC.mCarte, which every handler uses.
    ''' </summary>
    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim TempsDebut As Date = Now
        onInfoLog("")
        onInfoLog("")

        onInfoLog("NOTE:" & vbTab & "Début de la Proc RAPPORTSTAT, " & TempsDebut.ToLongDateString() & " " & TempsDebut.ToLongTimeString())
        onInfoLog("")
        Dim i As Integer
        Dim P1 As MyOption
        ' Options run in execution order from 1 up to the count of execution lines, so the index
        ' is 1-based.
        For i = 1 To P.GetNbLignesMultipleExecution

            P1 = P.GetItemByExecutionOrder(i)
            Try
                ExecuteOption(P1)
            Catch ex As MyErreurException

                ' The map is redrawn before the rethrow, unless NOREDRAW has run, so changes made
                ' by earlier options still show after an abort.
                If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
                    mCC.mCarte.ReDraw()
                End If
                ' Rethrowing as InvalidCastException keeps the message, so callers see one
                ' exception type whatever went wrong.
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                ' A warning is logged and the loop moves on to the next option.
                onInfoLog(ex.Message)
            Catch ex As Exception
                ' Any other failure, such as a null reference, is handled like a
                ' MyErreurException: redraw, then abort.
                If mCC.mCarte IsNot Nothing AndAlso IsRedessine Then
                    mCC.mCarte.ReDraw()
                End If
                Throw New InvalidCastException(ex.Message)
            End Try
        Next
        If mCC.mCarte IsNot Nothing Then
            If Rapp IsNot Nothing Then
                ' Statistics are pushed to the graphs only if a variable was chosen through VAR
                ' and the data file it came from still exists.
                If Rapp.Var <> "" And File.Exists(Rapp.Fichier) Then
                    Rapp.mGraphs.SetStat(Rapp.Stat, True)
                End If
            End If
            ' NOREDRAW sets IsRedessine to False, which suppresses this final redraw as well as
            ' the ones on error.
            If IsRedessine Then mCC.mCarte.ReDraw()
        End If

        Dim TempsTotal As TimeSpan = Date.Now.Subtract(TempsDebut)

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc RAPPORTSTAT, le traitement a pris : " & FormatIntervalTemps(TempsTotal))
        onInfoLog("")

    End Sub

    Private Sub ExecuteOption(ByVal Op As MyOption)
        ' An option that is not properly initialised stops the run before it is dispatched.
        If Op.IsInit = False Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If


        ' Matching uses StartsWith, so the first prefix that fits wins and any name beginning with
        ' a prefix, for example VARX, goes to that handler; a name matching no prefix is silently
        ' skipped.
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

    Private Sub GestionGRAPHPARAMS(ByVal Op As MyOption)
        ' Every graph setting changes the report opened by OUVRE, so one must be open.
        If Rapp Is Nothing Then
            Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
        End If
        ' NBCLASSES keeps the current class count when absent.
        Rapp.mGraphs.mParams.NbClasses = Op.Args("NBCLASSES").GetInteger(Rapp.mGraphs.mParams.NbClasses)
        ' ISTRANSPARENT and ISTEXT are presence flags, so leaving one out resets it to False
        ' instead of keeping the earlier value.
        Rapp.mGraphs.mParams.IsCouleurTransparent = Op.Args("ISTRANSPARENT").IsInit

        Rapp.mGraphs.mParams.IsText = Op.Args("ISTEXT").IsInit
        If Op.Args("ISTEXT").IsInit Then
            ' Each font part falls back to the matching part of the current font, so only the
            ' supplied parts change.
            Dim NomPolice As String = Op.Args("NOMPOLICE").GetString(Rapp.mGraphs.mParams.F.Name)
            ' The float font size goes through CInt, which rounds, so a size of 8.25 becomes 8.
            Dim TaillePolice As Integer = Op.Args("TAILLEPOLICE").GetInteger(CInt(Rapp.mGraphs.mParams.F.Size))
            Dim StylePolice As FontStyle = Op.Args("STYLEPOLICE").GetStylePolice(Rapp.mGraphs.mParams.F.Style)
            Dim F As New Font(NomPolice, TaillePolice, StylePolice)
            Rapp.mGraphs.mParams.F = F

            Rapp.mGraphs.mParams.FormatValeur = Op.Args("FORMAT").GetString(Rapp.mGraphs.mParams.FormatValeur)
            Rapp.mGraphs.mParams.CouleurPolice = Op.Args("COLORTEXT").GetColor(Rapp.mGraphs.mParams.CouleurPolice)
        End If

        If Op.Args("LISTEHREF").IsInit Then
            ' Commas are turned into semicolons, so "a,b" is stored as "a;b".
            Rapp.mGraphs.mParams.ListeHRef = Op.Args("LISTEHREF").GetString(Rapp.mGraphs.mParams.ListeHRef).Replace(",", ";")
        End If

    End Sub


    Private Sub GestionNOREDRAW(ByVal Op As MyOption)
        If Op.IsInit = False Then Exit Sub
        ' This flag is read in SetProcOptions, both in the error handlers and after the loop.
        IsRedessine = False

    End Sub

    Private Sub GestionCLEARALL(ByVal Op As MyOption)
        If Op.IsInit = False Then Exit Sub
        ' With no layer selected, the map itself is the target, and its report list is emptied.
        If IR Is Nothing Then IR = mCC.mCarte
        IR.RapportStatistiques.Clear()

    End Sub

    Private Sub GestionBACKGROUND(ByVal Op As MyOption)
        If Rapp Is Nothing Then
            Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
        End If

        ' Bad argument values only log a warning here and processing goes on, unlike the
        ' MyErreurException thrown when no report is open.
        Try
            Rapp.mBackground.Back.GetProprietesFromBackground(GetBackGroundInterieur(Op))
        Catch ex As Exception
            onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option BACKGROUND, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
        End Try
    End Sub

    Private Sub GestionBORDER(ByVal Op As MyOption)
        If Rapp Is Nothing Then
            Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
        End If
        Try
            ' The empty prefix means argument names are read as is, such as TYPE and WIDTH1.
            Dim Tmp As MyBordReseau = GetBackGroundBord(Op, "")
            ' IsBord is assigned directly before the other border properties are copied from the
            ' parsed border.
            Rapp.mBackground.Bord.IsBord = Tmp.IsBord
            Rapp.mBackground.Bord.GetProprietesFromBord(Tmp)
        Catch ex As Exception
            onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option BORDER, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
        End Try
    End Sub


    Private Sub GestionVAR(ByVal Op As MyOption)
        If Rapp Is Nothing Then
            Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
        End If

        If IR Is Nothing Then
            Throw New MyErreurException("Aucune couche n'est sélectionnée.", Op)
        End If
        ' The variable is looked up by the option's own value in the selected layer's attribute
        ' table.
        Var = IR.TableSELRAZO.VariablesAttributs.Variable(Op.GetString())
        If Var Is Nothing Then
            Throw New MyErreurException("La variable " & Op.GetString() & " n'appartient pas à la table d'attributs.", Op)
        End If
        ' The report records the table's file and variable name; SetProcOptions checks both after
        ' the loop before calling SetStat.
        Rapp.Fichier = IR.TableSELRAZO.Fichier
        Rapp.Var = Var.Nom

        Rapp.SetStat()
    End Sub


    Private Sub GestionOUVRE(ByVal Op As MyOption)
        ' Picks the target layer as GetIRapportable does, except that an unknown layer name leaves
        ' IR at its previous value instead of setting it to Nothing.
        If Op.Args("CARTE").IsInit Then
            IR = mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").Texte)
            If P IsNot Nothing Then IR = P
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim R As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").Texte)
            If R IsNot Nothing Then IR = R
        ElseIf Op.Args("POINT").IsInit Then
            Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").Texte)
            If P IsNot Nothing Then IR = P
        ElseIf Op.Args("FLUX").IsInit Then
            Dim P As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").Texte)
            If P IsNot Nothing Then IR = P
        Else
            IR = mCC.mCarte
        End If

        ' ID is checked after IR is set, so a missing ID aborts the run but IR has already
        ' changed.
        If Op.Args("ID").IsInit = False Then
            Throw New MyErreurException("L'argument ID est requis pour l'option OUVRE.", Op)
        End If

        Dim Arg As MyArg = Op.Args("FICHIER")
        ' Without FICHIER no report is loaded and Rapp keeps whatever was opened before.
        If Arg.IsInit Then
            Dim Fichier As String = RenvoiFichier(Arg.GetString(), "rapp")
            If File.Exists(Fichier) = False Then
                Throw New MyErreurException("Le rapport " & Arg.GetString() & " n'existe pas.", Op)
            End If

            ' The loaded report becomes the shared Rapp used by later options and is added to the
            ' chosen layer's report list.
            Rapp = MyOuverture.LoadRAPPORT(Fichier)
            If Rapp Is Nothing Then
                Throw New MyErreurException("Le rapport " & Fichier & " n'est pas un rapport statistique valide.", Op)
            End If
            Rapp.ID = Op.Args("ID").GetString()
            IR.RapportStatistiques.Add(Rapp)
        End If

    End Sub

    Private Sub GestionSAUVER(ByVal Op As MyOption)
        If Rapp Is Nothing Then
            Throw New MyErreurException("Aucun rapport n'est ouvert.", Op)
        End If

        Dim Arg As MyArg = Op.Args("FICHIER")
        ' Without FICHIER the option does nothing and no error is raised.
        If Arg.IsInit Then
            Dim Fichier As String = RenvoiFichier(Arg.GetString(), "rapp")
            MyOuverture.SaveRAPPORT(Rapp, Fichier)
        End If

    End Sub

    Private Sub GestionSELECT(ByVal Op As MyOption)

        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        End If

        ' An unknown layer name makes IR Nothing, so a later VAR aborts with "no layer selected".
        IR = GetIRapportable(Op)

    End Sub

    Private Function GetIRapportable(ByVal Op As MyOption) As IRapportable
        Dim IR As IRapportable = Nothing

        ' Arguments are checked in a fixed order, so when several are given CARTE wins, then
        ' POLYGONE, RESEAU, POINT and FLUX; with none the whole map is used.
        If Op.Args("CARTE").IsInit Then
            IR = mCC.mCarte
        ElseIf Op.Args("POLYGONE").IsInit Then
            Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").Texte)
            If P IsNot Nothing Then IR = P
        ElseIf Op.Args("RESEAU").IsInit Then
            Dim R As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").Texte)
            If R IsNot Nothing Then IR = R
        ElseIf Op.Args("POINT").IsInit Then
            Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").Texte)
            If P IsNot Nothing Then IR = P
        ElseIf Op.Args("FLUX").IsInit Then
            Dim P As MyFlux = mCC.mCarte.mFlux(Op.Args("FLUX").Texte)
            If P IsNot Nothing Then IR = P
        Else
            IR = mCC.mCarte
        End If

        Return IR
    End Function


    Private Function GetBackGroundInterieur(ByVal Op As MyOption) As MyBackPathInterieur
        Dim Bi As New MyBackPathInterieur

        Try
            ' Enum.Parse fails on a missing or unknown name, and the catch then falls back to
            ' GaucheDroite.
            Bi.BackDegrade = System.Enum.Parse(GetType(TypeDegrade), Op.Args("DEGRADE").Texte)
        Catch ex As Exception
            Bi.BackDegrade = TypeDegrade.GaucheDroite
        End Try

        Bi.TypeHachure = Op.Args("STYLEHACHURE").GetStyleHachure(HatchStyle.BackwardDiagonal)
        Bi.Col1 = Op.Args("COLOR1").GetColor(Color.White)
        Bi.Col2 = Op.Args("COLOR2").GetColor(Color.LightSkyBlue)
        ' The background is filled unless ISVIDE is present; gradient and hatching are used only
        ' when their flags are present.
        Bi.IsBack = Not Op.Args("ISVIDE").IsInit
        Bi.IsDegrade = Op.Args("ISDEGRADE").IsInit
        Bi.IsHachure = Op.Args("ISHACHURE").IsInit
        ' Opacity defaults to 100 when OPACITE is absent.
        Bi.Opacite = Op.Args("OPACITE").GetInteger(100)

        Return Bi
    End Function

    Private Function GetBackGroundBord(ByVal Op As MyOption) As MyBordReseau
        Return GetBackGroundBord(Op, "")
    End Function

    ''' <summary>
    ''' Prefix is prepended to argument names, so with prefix "B" the type is read from BTYPE;
    ''' ISBORD is read without the prefix.
    ''' </summary>
    Private Function GetBackGroundBord(ByVal Op As MyOption, ByVal Prefix As String) As MyBordReseau
        Dim Bf As New MyBordReseau
        Try
            ' A missing or unknown TYPE falls back to a plain line border.
            Bf.mType = System.Enum.Parse(GetType(IBord.TypeBordure), Op.Args(Prefix & "TYPE").Texte)
        Catch ex As Exception
            Bf.mType = IBord.TypeBordure.Ligne
        End Try

        ' Defaults when an argument is absent: widths 1, colours black and gold, spacings 2,
        ' opacity 100, dot length 4.
        Bf.DWidth1 = Op.Args(Prefix & "WIDTH1").GetInteger(1)
        Bf.DWidth2 = Op.Args(Prefix & "WIDTH2").GetInteger(1)
        Bf.Color1 = Op.Args(Prefix & "COLOR1").GetColor(Color.Black)
        Bf.Color2 = Op.Args(Prefix & "COLOR2").GetColor(Color.Gold)
        Bf.Espace1 = Op.Args(Prefix & "ESPACE1").GetInteger(2)
        Bf.Espace2 = Op.Args(Prefix & "ESPACE2").GetInteger(2)
        Bf.EspaceDot = Op.Args(Prefix & "ESPACEDOT").GetInteger(2)
        Bf.IsBord = Op.Args("ISBORD").IsInit
        Bf.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(100)
        Bf.LongueurDot = Op.Args(Prefix & "LONGDOT").GetInteger(4)

        Return Bf
    End Function


    Protected Sub onInfoLog(ByVal Info As String)
        ' Every log line from this procedure goes out through the Infolog event.
        RaiseEvent Infolog(Info)
    End Sub
End Class
End Namespace
