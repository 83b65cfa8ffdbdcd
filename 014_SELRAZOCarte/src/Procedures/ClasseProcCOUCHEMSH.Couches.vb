' Runs the layer, attribute-variable and schema commands of the map script: each Gestion method
' takes one parsed MyOption, checks that a map is open in mCC.mCarte, then reads or changes the
' shared fields IA, IsSelection and IsRedessine. GestionSELECT, GestionCOUCHES and GestionREDRAW
' assign IA from GetCoucheFactory, and the later commands (SETID, JOINTUREFICHIER, the four schema
' commands, SETOPACITE, SETVARANALYSE, SETVARCATEGORIE) refuse to run until IA is set and
' IsSelection is False. A script therefore selects a layer first, sets an identifier with SETID
' before JOINTUREFICHIER, and then sets an analysis variable and its schemas. Failures are raised
' as MyErreurException or MyAttentionException carrying the offending option.
Imports System.Text
Imports Selrazo.Config
Imports Selrazo.CarteControl.Fonctions
Imports Selrazo.Carte.Base

Imports Selrazo.Carte.Couches

Namespace Procedures
Partial Public Class ClasseProcCOUCHEMSH : Implements IDisposable


#Region "Gestion des couches"

    ''' <summary>
    ''' Supprime une couche dans le fond de carte.
    ''' </summary>
    ''' <param name="Op"></param>
    ''' <remarks></remarks>
    Private Sub GestionSUPPRIMERCOUCHE(ByVal Op As MyOption)
        ' Every branch needs an open map, so this guard comes first; when Op is not initialised
        ' and a map is open, the method does nothing.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer de couche.", Op)
        ElseIf Op.IsInit Then
            ' With COUCHE the layer is named explicitly; without it the method falls back to the
            ' object held in IA.
            If Op.Args("COUCHE").IsInit Then
                ' The lookup is by the name given in COUCHE, but the removal below uses the found
                ' object's own NomCouche as the key.
                Dim lID As MyCoucheFactory = mCC.mCarte.mListeCouches.Item(Op.Args("COUCHE").GetString)
                If lID IsNot Nothing Then
                    mCC.mCarte.mListeCouches.Remove(lID.NomCouche)
                Else
                    Throw New MyAttentionException("La couche " & Op.Args("COUCHE").GetString & " n'existe pas.", Op)
                End If
            Else

                ' When IA is Nothing and no COUCHE is given, nothing is removed and no error is
                ' raised.
                If IA IsNot Nothing Then
                    Dim lTypeParent As Fonctions.TypeDeParent = IA.TypeParent
                    ' A Carte parent means the whole map's objects are removed rather than a
                    ' single entry of mListeCouches.
                    If lTypeParent = TypeDeParent.Carte Then
                        'supprimer tous les objets de la carte
                        mCC.mCarte.RemoveAllItems(False)
                        ' IA, IsSelection and the control's selection are reset in both branches,
                        ' so no later command acts on the removed object.
                        IA = Nothing
                        IsSelection = False
                        mCC.ClearSelected(True)
                    Else
                        ' Only the entry under IA's name is removed here; other layers stay.
                        mCC.mCarte.mListeCouches.Remove(IA.NomCouche)
                        IA = Nothing
                        IsSelection = False
                        mCC.ClearSelected(True)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Efface les analyses statistiques (variables et étiquettes)
    ''' </summary>
    ''' <param name="Op"></param>
    ''' <remarks></remarks>
    Private Sub GestionEFFACERANALYSE(ByVal Op As MyOption)
        ' Requires an initialised option and a non-null IA; otherwise, once a map is open, the
        ' call does nothing.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas supprimer d'analyse.", Op)
        ElseIf Op.IsInit AndAlso IA IsNot Nothing Then

            ' Clearing is refused while IsSelection is True, matching the other analysis commands.
            If IsSelection = False Then
                'supprimer l'analyse
                IA.ClearAnalyseEtiquettes(IA.EtiquetteInterval, False)
                IA.ClearValeurs(False)
            Else
                'on ne peut pas redessiner une sélection
                Throw New MyErreurException("vous ne pouvez pas supprimer d'analyse sur une selection.", Op)
            End If
        End If
        
    End Sub

    ''' <summary>
    ''' Ne redessine pas les objets affectés par le redessin
    ''' </summary>
    ''' <param name="Op"></param>
    ''' <remarks></remarks>
    Private Sub GestionNOREDRAW(ByVal Op As MyOption)
        ' Nothing in this file sets IsRedessine back to True; an initialised NOREDRAW keeps it
        ' False for whatever reads it later.
        If Op.IsInit Then IsRedessine = False

    End Sub

    ''' <summary>
    ''' Replaces IA with the layer found by GetCoucheFactory and applies OPACITE, LABEL and ACTIVER
    ''' to it; a failed lookup leaves IA as Nothing without raising an error.
    ''' </summary>
    Private Sub GestionSELECT(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas sélectionner de couche.", Op)
        Else
            ' Any earlier IA is overwritten here, even when the lookup returns Nothing.
            IA = GetCoucheFactory(Op)
            If IA IsNot Nothing Then

                'clear selection
                If Op.Args("CLEARSELECTION").IsInit Then
                    ' CLEARSELECTION is applied before IsSelection is computed, so an option with
                    ' CLEARSELECTION always ends with IsSelection False.
                    IA.SelectedIDs.Clear()
                End If
                ' IsSelection is True only when selected IDs remain, e.g. 3 selected IDs and no
                ' CLEARSELECTION gives True and blocks the opacity change below.
                IsSelection = IA.SelectedIDs.Count > 0

                ' The non-short-circuit And is harmless here because both operands are simple
                ' reads.
                If IsSelection And Op.Args("OPACITE").IsInit Then
                    Throw New MyAttentionException("Vous ne pouvez pas définir d'opacité sur une sélection.", Op)
                Else
                    ' The current value is passed as the fallback, so absent OPACITE or LABEL
                    ' arguments leave the layer unchanged.
                    IA.Opacite = Op.Args("OPACITE").GetInteger(IA.Opacite)
                    IA.LabelCouche = Op.Args("LABEL").GetString(IA.LabelCouche)
                    ' DataBind runs after the new opacity and label are set, and the attribute
                    ' table is then closed.
                    IA.DataBind(False)
                    If IA.TableSELRAZO IsNot Nothing Then
                        IA.TableSELRAZO.CloseTable()
                    End If
                    ' Activation is optional and happens last, after binding and closing the
                    ' table.
                    If Op.Args("ACTIVER").IsInit Then
                        IA.ActiverCouche()
                    End If
                End If
            End If
        End If

        
    End Sub

    ''' <summary>
    ''' Same steps as GestionSELECT, but a layer that cannot be found raises an error, and
    ''' IsSelection is forced back to False once the settings are applied.
    ''' </summary>
    Private Sub GestionCOUCHES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas sélectionner de couche.", Op)
        Else
            ' As in GestionSELECT, a failed lookup clears IA before the exception below is thrown.
            IA = GetCoucheFactory(Op)

            If IA IsNot Nothing Then

                'clear selection
                If Op.Args("CLEARSELECTION").IsInit Then
                    IA.SelectedIDs.Clear()
                End If
                IsSelection = IA.SelectedIDs.Count > 0


                If IsSelection And Op.Args("OPACITE").IsInit Then
                    Throw New MyAttentionException("Vous ne pouvez pas définir d'opacité sur une sélection.", Op)
                Else
                    IA.Opacite = Op.Args("OPACITE").GetInteger(IA.Opacite)
                    IA.LabelCouche = Op.Args("LABEL").GetString(IA.LabelCouche)
                    IA.DataBind(False)
                    ' Resetting IsSelection here lets later commands such as SETVARANALYSE run
                    ' even though selected IDs may still be kept in IA.SelectedIDs.
                    IsSelection = False
                    If IA.TableSELRAZO IsNot Nothing Then
                        IA.TableSELRAZO.CloseTable()
                    End If
                    If Op.Args("ACTIVER").IsInit Then
                        IA.ActiverCouche()
                    End If

                End If
            Else
                ' The option text is appended so the message shows which command failed to find a
                ' layer.
                Throw New MyAttentionException("Aucune couche n'est sélectionnée. " & vbCrLf & Op.ToString, Op)
            End If

        End If
    End Sub

    ''' <summary>
    ''' With CALQUES only the final bitmap is rebuilt; otherwise the layer from GetCoucheFactory is
    ''' redrawn first, and nothing at all is redrawn if that lookup fails.
    ''' </summary>
    Private Sub GestionREDRAW(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas redessiner de couche.", Op)
        Else
            ' CALQUES skips GetCoucheFactory, so IA keeps its previous value in this branch.
            If Op.Args("CALQUES").IsInit Then
                mCC.mCarte.RedrawBMPFinal()
                mCC.P.Invalidate()
            Else

                ' IA is reassigned here too, so REDRAW also changes which object later commands
                ' act on.
                IA = GetCoucheFactory(Op)


                If IA IsNot Nothing Then

                    ' The layer is redrawn before RedrawBMPFinal so the rebuilt bitmap includes
                    ' its new drawing, and Invalidate then asks mCC.P to repaint.
                    IA.ReDrawIA()

                    mCC.mCarte.RedrawBMPFinal()
                    mCC.P.Invalidate()
                End If

            End If
        End If

    End Sub
#End Region


#Region "Gestion des variables"

    ''' <summary>
    ''' Définit la variable qui sera utilisée pour l'identification des objets
    ''' </summary>
    ''' <param name="Op"></param>
    ''' <remarks></remarks>
    Private Sub GestionSETID(ByVal Op As MyOption)
        ' The guards run in order: an open map, a non-null IA, then no active selection.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'identifiant.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Vous devez d'abord sélectionner une couche, vous ne pouvez pas définir d'identifiant.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir d'identifiant sur une sélection.", Op)
        Else
            ' An uninitialised option passes the guards and then does nothing.
            If Op.IsInit Then
                Try
                    Dim p_var As String
                    ' VAR is required; its absence is raised as MyErreurException inside the Try
                    ' and passes through the first Catch unchanged.
                    If Op.Args("VAR").IsInit Then
                        p_var = Op.Args("VAR").GetString
                    Else
                        Throw New MyErreurException("L'option SETID requiert la définition d'une variable avec l'argument VAR.", Op)
                    End If

                    ' When IA has no attribute table the identifier is silently left as it was.
                    If IA.TableSELRAZO IsNot Nothing Then
                        Dim vars As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
                        ' Variable names are compared in upper case, so VAR=code and VAR=CODE name
                        ' the same column.
                        If vars.VariableExiste(p_var.ToUpper) Then
                            ' IsIDVar checks the column, by index, in the table's file; going by
                            ' the message below, a column with duplicate values is refused as an
                            ' identifier.
                            If MyFichier.IsIDVar(IA.TableSELRAZO.Fichier, vars.IndiceVariable(p_var.ToUpper)) Then
                                IA.SetIDVar(p_var)
                            Else
                                Throw New MyErreurException("La variable " & p_var & " ne peut pas être définie comme identifiant car elle possède des doublons", Op)
                            End If
                        Else
                            Throw New MyErreurException("La variable " & p_var & " n'existe pas dans la table " & IA.TableSELRAZO.Fichier, Op)
                        End If
                    End If


                Catch ex As MyErreurException
                    ' The script's own exception types are rethrown so their messages and attached
                    ' option reach the caller.
                    Throw ex
                Catch ex As MyAttentionException
                    Throw ex
                Catch ex As Exception
                    ' Any other failure is wrapped with an SETID-specific message that keeps the
                    ' inner message text.
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETID, " & vbCrLf & ex.Message)
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Joint une table selrazo avec les attributs ou la couche sélectionnée
    ''' </summary>
    ''' <param name="Op"></param>
    ''' <remarks></remarks>
    Private Sub GestionJOINTUREFICHIER(ByVal Op As MyOption)
        ' Each guard matches one precondition of the join: open map, IA set, no selection, a
        ' .selrazo table attached to IA, and a key column chosen with SETID.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas joindre de fichier.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Vous devez d'abord sélectionner une couche pour effectuer une jointure.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas faire de jointure sur une sélection.", Op)
        ElseIf IA.TableSELRAZO Is Nothing Then
            Throw New MyErreurException("Aucune table .selrazo n'est associée au fond de carte." & vbCrLf & "ERREUR:" & vbTab & "Vous devez enregistrer le fond de carte et le réouvrir", Op)
        ElseIf IA.IDIndex < 0 Then
            Throw New MyErreurException("Aucune clé n'est définie", Op)
        Else
            Dim lArg As MyArg = Op.Args("FICHIER")
            Dim path As String
            If lArg.IsInit Then
                ' The FICHIER name is resolved through RenvoiFichier with "selrazo" and must exist
                ' on disk.
                path = RenvoiFichier(lArg.GetString, "selrazo")
                If Not IO.File.Exists(path) Then
                    Throw New MyErreurException("La table Cynorel " & lArg.GetString & " n'existe pas", Op)
                End If
            Else
                Throw New MyErreurException("L'option JOINTUREFICHIER requiert la définition d'une table avec l'argument FICHIER.", Op)
            End If

            ' VARID names the key column in the joined file; it is checked in upper case against
            ' that file's variables below.
            Dim p_varID As String
            If Op.Args("VARID").IsInit Then
                p_varID = Op.Args("VARID").GetString
            Else
                Throw New MyErreurException("Vous devez définir une clé de jointure (VARID) pour la table " & lArg.GetString, Op)
            End If

            ' Setting Fichier is what lets the new table report its VariablesAttributs in the
            ' check that follows.
            Dim f As New Selrazo.Data.MyTable
            f.Fichier = path

            If Not f.VariablesAttributs.VariableExiste(p_varID.ToUpper) Then
                Throw New MyErreurException("La variable " & p_varID & " n'appartient pas à la table " & lArg.GetString, Op)
            Else
                ' The joined file's key must also pass IsIDVar, so both sides of the join use
                ' columns without duplicates.
                If MyFichier.IsIDVar(path, f.VariablesAttributs.IndiceVariable(p_varID.ToUpper)) Then
                    ' The map-side key name is read by IDIndex before the tables are closed,
                    ' because it is needed as an argument to the join.
                    Dim p_varIDCarte As String = IA.TableSELRAZO.mVariables(IA.IDIndex).Nom
                    ' Both tables are closed before the join runs on IA and f.
                    IA.TableSELRAZO.CloseTable()
                    f.CloseTable()
                    ' SetHandle and RemoveHandle bracket the join with mCC; RemoveHandle is
                    ' skipped if JointureGaucheID throws.
                    MyFichier.SetHandle(Me.mCC)
                    MyFichier.JointureGaucheID(IA, f, p_varIDCarte, p_varID.ToUpper, True)
                    MyFichier.RemoveHandle(Me.mCC)

                    ' Assigning Fichier its own value runs the setter again, as for f above, so
                    ' the table's variables reflect the file after the join.
                    IA.TableSELRAZO.Fichier = IA.TableSELRAZO.Fichier
                    ' IA's variable list is emptied and refilled from the table's attribute
                    ' variables, so columns brought in by the join become visible on the layer.
                    IA.Variables.Dispose()
                    IA.Variables.AddImport(IA.TableSELRAZO.VariablesAttributs)

                Else
                    Throw New MyErreurException("La table " & lArg.GetString & " possède des doublons pour la variable " & p_varID, Op)
                End If
            End If


        End If
    End Sub

#End Region

#Region "Schémas"

    ''' <summary>
    ''' With LISTE the command only publishes the available colour schemas and needs no open map;
    ''' otherwise it applies the SCHEMA colour schema to IA.
    ''' </summary>
    Private Sub GestionSCHEMACOULEURS(ByVal Op As MyOption)

        'dans le cas où le tri de la liste est demandé
        If Op.Args("LISTE").IsInit Then

            Dim p_args As String
            Dim p_arglistes, p_listestring As String
            ' The macro variable name comes from LISTE and defaults to LISTESCHEMAS when LISTE
            ' carries no value.
            p_arglistes = Op.Args("LISTE").GetString("LISTESCHEMAS")
            Dim p_listeschemas As List(Of String) = Utilities.Schemas.MySchemaCouleurs.Instance.ToStrings
            Dim i As Integer
            p_listestring = ""
            If p_listeschemas.Count > 0 Then
                ' Each name but the last is followed by a comma and the last is appended alone, so
                ' no trailing comma appears; for example A, B, C gives "A,B,C".
                For i = 0 To p_listeschemas.Count - 2
                    p_listestring = p_listestring & p_listeschemas(i) & ","
                Next
                p_listestring = p_listestring & p_listeschemas(p_listeschemas.Count - 1)
            End If

            ' An empty schema list produces no %Let statement, so the macro variable is left
            ' untouched.
            If p_listestring <> "" Then
                ' For names A and B this builds "%Let LISTESCHEMAS = A,B ;", which onCompile then
                ' runs as a script statement.
                p_args = "%Let " & p_arglistes & " = " & p_listestring & " ;"
                onCompile(p_args, False, True)
            End If
            
            ' Returning here keeps LISTE from falling through to the map and layer checks below.
            Exit Sub
        End If

        'dans  les autres cas
        If mCC.mCarte Is Nothing Then
            ' These guards mirror the other analysis commands: open map, IA set, no active
            ' selection.
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
        Else
            ' When IA has no intervals the command does nothing and raises no error.
            If IA.Intervals Is Nothing Then
            Else
                Dim p_mdp As String                    
                If Op.Args("SCHEMA").IsInit Then
                    p_mdp = Op.Args("SCHEMA").GetString
                    ' An unknown schema name is logged as a warning and replaced by DEFAUT instead
                    ' of stopping the script.
                    If Not Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(p_mdp) Then
                        onInfoLogATTENTION("Le schéma de couleur " & p_mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        p_mdp = "DEFAUT"
                    End If
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If

                ' INVERSE is a presence flag; any initialised INVERSE argument passes True.
                IA.OuvreSchemaCouleur(p_mdp, False, Op.Args("INVERSE").IsInit)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as GestionSCHEMACOULEURS, using the symbol schemas of MySchemaPuces and
    ''' OuvreSchemaPuce.
    ''' </summary>
    Private Sub GestionSCHEMAPUCES(ByVal Op As MyOption)
        'dans le cas où le tri de la liste est demandé
        If Op.Args("LISTE").IsInit Then

            Dim p_args As String
            Dim p_arglistes, p_listestring As String
            p_arglistes = Op.Args("LISTE").GetString("LISTESCHEMAS")
            ' The list is built from MySchemaPuces, so the published macro variable lists symbol
            ' schemas, with the same comma rule as for colours.
            Dim p_listeschemas As List(Of String) = Utilities.Schemas.MySchemaPuces.Instance.ToStrings
            Dim i As Integer
            p_listestring = ""
            If p_listeschemas.Count > 0 Then
                For i = 0 To p_listeschemas.Count - 2
                    p_listestring = p_listestring & p_listeschemas(i) & ","
                Next
                p_listestring = p_listestring & p_listeschemas(p_listeschemas.Count - 1)
            End If

            If p_listestring <> "" Then
                p_args = "%Let " & p_arglistes & " = " & p_listestring & " ;"
                onCompile(p_args, False, True)
            End If

            Exit Sub
        End If

        ' The messages still mention colour schemas, but the guards are the same three
        ' preconditions.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
        Else
            ' A layer without intervals skips the symbol schema without raising an error.
            If IA.Intervals Is Nothing Then
            Else
                Dim p_mdp As String
                If Op.Args("SCHEMA").IsInit Then
                    p_mdp = Op.Args("SCHEMA").GetString
                    If Not Utilities.Schemas.MySchemaPuces.Instance.ContainsKey(p_mdp) Then
                        onInfoLogATTENTION("Le schéma de symboles " & p_mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        p_mdp = "DEFAUT"
                    End If
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
                IA.OuvreSchemaPuce(p_mdp, False, Op.Args("INVERSE").IsInit)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as GestionSCHEMACOULEURS for arrow schemas, using MySchemaFleches and
    ''' OuvreSchemaFleche.
    ''' </summary>
    Private Sub GestionSCHEMAFLECHES(ByVal Op As MyOption)

       
        'dans le cas où le tri de la liste est demandé
        If Op.Args("LISTE").IsInit Then

            Dim p_args As String
            Dim p_arglistes, p_listestring As String
            p_arglistes = Op.Args("LISTE").GetString("LISTESCHEMAS")
            Dim p_listeschemas As List(Of String) = Utilities.Schemas.MySchemaFleches.Instance.ToStrings
            Dim i As Integer
            p_listestring = ""
            If p_listeschemas.Count > 0 Then
                For i = 0 To p_listeschemas.Count - 2
                    p_listestring = p_listestring & p_listeschemas(i) & ","
                Next
                p_listestring = p_listestring & p_listeschemas(p_listeschemas.Count - 1)
            End If

            If p_listestring <> "" Then
                p_args = "%Let " & p_arglistes & " = " & p_listestring & " ;"
                onCompile(p_args, False, True)

            End If

            Exit Sub
        End If


        ' LISTE has already returned above, so only schema application reaches these guards.
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
        Else
            If IA.Intervals Is Nothing Then
            Else
                Dim p_mdp As String
                If Op.Args("SCHEMA").IsInit Then
                    p_mdp = Op.Args("SCHEMA").GetString
                    If Not Utilities.Schemas.MySchemaFleches.Instance.ContainsKey(p_mdp) Then
                        onInfoLogATTENTION("Le schéma de flèches " & p_mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        p_mdp = "DEFAUT"
                    End If
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
                IA.OuvreSchemaFleche(p_mdp, False, Op.Args("INVERSE").IsInit)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same flow as GestionSCHEMACOULEURS for border schemas, using MySchemaBords and
    ''' OuvreSchemaBordure.
    ''' </summary>
    Private Sub GestionSCHEMABORDS(ByVal Op As MyOption)

        'dans le cas où le tri de la liste est demandé
        If Op.Args("LISTE").IsInit Then

            Dim p_args As String
            Dim p_arglistes, p_listestring As String
            p_arglistes = Op.Args("LISTE").GetString("LISTESCHEMAS")
            Dim p_listeschemas As List(Of String) = Utilities.Schemas.MySchemaBords.Instance.ToStrings
            Dim i As Integer
            p_listestring = ""
            If p_listeschemas.Count > 0 Then
                For i = 0 To p_listeschemas.Count - 2
                    p_listestring = p_listestring & p_listeschemas(i) & ","
                Next
                p_listestring = p_listestring & p_listeschemas(p_listeschemas.Count - 1)
            End If

            If p_listestring <> "" Then
                p_args = "%Let " & p_arglistes & " = " & p_listestring & " ;"
                onCompile(p_args, False, True)

            End If

            Exit Sub
        End If

        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas ouvrir de schéma de couleurs sur une sélection.", Op)
        Else
            If IA.Intervals Is Nothing Then
            Else
                Dim p_mdp As String
                If Op.Args("SCHEMA").IsInit Then
                    p_mdp = Op.Args("SCHEMA").GetString
                    If Not Utilities.Schemas.MySchemaBords.Instance.ContainsKey(p_mdp) Then
                        onInfoLogATTENTION("Le schéma de bordures " & p_mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                        p_mdp = "DEFAUT"
                    End If
                Else
                    Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
                End If
                IA.OuvreSchemaBordure(p_mdp, False, Op.Args("INVERSE").IsInit)
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Changes only the opacity of IA; unlike GestionSELECT it needs an existing IA and does not
    ''' rebind or close the table.
    ''' </summary>
    Private Sub GestionSETOPACITE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir d'opacité sur une sélection.", Op)
        Else

            ' Without an OPACITE argument the current opacity is passed back as the fallback and
            ' stays unchanged.
            IA.Opacite = Op.Args("OPACITE").GetInteger(IA.Opacite)
        End If
    End Sub

    ''' <summary>
    ''' Picks the analysis variable for IA and derives the value type from the column type:
    ''' non-numeric columns become Categorielle and numeric ones Numerique.
    ''' </summary>
    Private Sub GestionSETVARANALYSE(ByVal Op As MyOption)
        ' SELECTED is never changed in this method, so the test further down amounts to p_isnum =
        ' True.
        Dim SELECTED As Boolean = True
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir de variable d'analyse sur une sélection.", Op)
        Else

            'clear ancienne analyse
            If Op.Args("SUPPRIMER").IsInit Then
                ' SUPPRIMER clears the previous labels and values before anything else, even when
                ' the VAR checks below fail.
                IA.ClearAnalyseEtiquettes(IA.EtiquetteInterval, False)
                IA.ClearValeurs(False)
            End If

            Dim p_var As String = ""
            ' With SUPPRIMER and no VAR the call only clears and returns; without either argument
            ' it raises an error.
            If Op.Args("VAR").IsInit Then
                p_var = Op.Args("VAR").GetString
            ElseIf Not Op.Args("SUPPRIMER").IsInit Then
                Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
            Else
                Exit Sub
            End If
            ' The attribute table is checked only after SUPPRIMER has already cleared the old
            ' analysis.
            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            Else

                'test de l'existence de la variable dans la table

                Dim var As Parseur.MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(p_var.ToUpper)
                ' The variable is looked up in upper case; a missing one raises an error after any
                ' SUPPRIMER clearing has happened.
                If var IsNot Nothing Then

                    ' An ETIQUETTES key that is not in mEtiquettes is silently ignored, as is a
                    ' label whose ParentObjet is not IA.
                    If Op.Args("ETIQUETTES").IsInit AndAlso mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ETIQUETTES").GetString) Then
                        Dim p_etiquette As MyEtiquette = mCC.mCarte.mEtiquettes.Item(Op.Args("ETIQUETTES").GetString)
                        If p_etiquette.ParentObjet Is IA Then
                            ' The previous label analysis is cleared only when it is set and
                            ' differs from the new label, so re-selecting the same label keeps it.
                            If IA.EtiquetteInterval <> p_etiquette.ID And IA.EtiquetteInterval <> "" Then
                                IA.ClearAnalyseEtiquettes(IA.EtiquetteInterval, False)
                            End If
                            IA.EtiquetteInterval = p_etiquette.ID
                        End If
                    End If
                    ' Values are cleared again whether or not SUPPRIMER was given, so each new
                    ' variable starts from empty values.
                    IA.ClearValeurs(False)
                    ' A non-numeric column forces Categorielle; the numeric case sets Numerique
                    ' through the comparison with SELECTED.
                    Dim p_isnum As Boolean = Parseur.MyVariable.IsTypeNumeric(var.mType)
                    If Not p_isnum Then
                        IA.ValueType = Fonctions.TypeValeur.Categorielle
                    ElseIf p_isnum = SELECTED Then
                        IA.ValueType = Fonctions.TypeValeur.Numerique
                    End If


                    ' Without TYPE the current schema type's name is used, so parsing it back
                    ' keeps the same value.
                    Dim p_type As String = Op.Args("TYPE").GetString(IA.TypeDeSchema.ToString)
                    ' The Boolean result is discarded; Enum.TryParse writes its result argument
                    ' even when parsing fails, and it matches names case-sensitively.
                    Call [Enum].TryParse(p_type, IA.TypeDeSchema)
                    ' The value type set above decides whether the column is loaded as categories
                    ' or as numeric values.
                    If IA.ValueType = Fonctions.TypeValeur.Categorielle Then
                        IA.SetCategorieVar(p_var.ToUpper, False, False)
                    Else
                        IA.SetValeurVar(p_var.ToUpper, False, False)
                    End If

                    ' Only colour and symbol schemas can be chained here; each falls back to
                    ' DEFAUT with a warning when unknown.
                    If Op.Args("SCHEMACOULEURS").IsInit Then
                        Dim mdp As String
                        mdp = Op.Args("SCHEMACOULEURS").GetString
                        If Not Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(mdp) Then
                            onInfoLogATTENTION("Le schéma de couleurs " & mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                            mdp = "DEFAUT"
                        End If
                        IA.OuvreSchemaCouleur(mdp, False, Op.Args("INVERSE").IsInit)
                    End If
                    If Op.Args("SCHEMAPUCES").IsInit Then
                        Dim mdp As String
                        mdp = Op.Args("SCHEMAPUCES").GetString
                        If Not Utilities.Schemas.MySchemaPuces.Instance.ContainsKey(mdp) Then
                            onInfoLogATTENTION("Le schéma de symboles " & mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                            mdp = "DEFAUT"
                        End If
                        IA.OuvreSchemaPuce(mdp, False, Op.Args("INVERSE").IsInit)
                    End If
                Else
                    Throw New MyAttentionException("La variable " & p_var & " n'existe pas dans la table " & IA.TableSELRAZO.Fichier, Op)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like GestionSETVARANALYSE but always loads the column as categories whatever its type, and
    ''' VAR is required even with SUPPRIMER.
    ''' </summary>
    Private Sub GestionSETVARCATEGORIE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable catégorielle.", Op)
        ElseIf IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        ElseIf IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir de variable catégorielle sur une sélection.", Op)
        Else
            Dim p_var As String = ""
            ' VAR is checked before SUPPRIMER, so a clear-only call is not possible with this
            ' command.
            If Op.Args("VAR").IsInit Then
                p_var = Op.Args("VAR").GetString
            Else
                Throw New MyAttentionException("L'option SETVARCATEGORIE requiert la définition d'une variable avec l'argument VAR.", Op)
            End If

            ' The table must exist before SUPPRIMER clears anything, which differs from the order
            ' in GestionSETVARANALYSE.
            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            Else

                'clear ancienne analyse
                If Op.Args("SUPPRIMER").IsInit Then
                    ' Label clearing is skipped when no label interval is set; only the values are
                    ' cleared then.
                    If IA.EtiquetteInterval <> "" Then
                        IA.ClearAnalyseEtiquettes(IA.EtiquetteInterval, False)
                    End If
                    IA.ClearValeurs(False)
                End If
                'test de l'existence de la variable dans la table

                Dim var As Parseur.MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(p_var.ToUpper)
                If var IsNot Nothing Then

                    If Op.Args("ETIQUETTES").IsInit AndAlso mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ETIQUETTES").GetString) Then
                        Dim p_etiquette As MyEtiquette = mCC.mCarte.mEtiquettes.Item(Op.Args("ETIQUETTES").GetString)
                        If p_etiquette.ParentObjet Is IA Then
                            If IA.EtiquetteInterval <> p_etiquette.ID And IA.EtiquetteInterval <> "" Then
                                IA.ClearAnalyseEtiquettes(IA.EtiquetteInterval, False)
                            End If
                            IA.EtiquetteInterval = p_etiquette.ID
                        End If
                    End If
                    ' Values are cleared on every successful lookup, so the category load starts
                    ' empty.
                    IA.ClearValeurs(False)

                    Dim p_type As String = Op.Args("TYPE").GetString(IA.TypeDeSchema.ToString)
                    Call [Enum].TryParse(p_type, IA.TypeDeSchema)
                    ' ValueType is not changed here; the column is loaded through SetCategorieVar
                    ' whatever the previous value type was.
                    IA.SetCategorieVar(p_var.ToUpper, False, False)

                    ' Schemas are applied after the categories are loaded, with the same DEFAUT
                    ' fallback and INVERSE flag as in GestionSETVARANALYSE.
                    If Op.Args("SCHEMACOULEURS").IsInit Then
                        Dim mdp As String
                        mdp = Op.Args("SCHEMACOULEURS").GetString
                        If Not Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(mdp) Then
                            onInfoLogATTENTION("Le schéma de couleurs " & mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                            mdp = "DEFAUT"
                        End If
                        IA.OuvreSchemaCouleur(mdp, False, Op.Args("INVERSE").IsInit)
                    End If
                    If Op.Args("SCHEMAPUCES").IsInit Then
                        Dim mdp As String
                        mdp = Op.Args("SCHEMAPUCES").GetString
                        If Not Utilities.Schemas.MySchemaPuces.Instance.ContainsKey(mdp) Then
                            onInfoLogATTENTION("Le schéma de symboles " & mdp & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                            mdp = "DEFAUT"
                        End If
                        IA.OuvreSchemaPuce(mdp, False, Op.Args("INVERSE").IsInit)
                    End If
                Else
                    Throw New MyAttentionException("La variable " & p_var & " n'existe pas dans la table " & IA.TableSELRAZO.Fichier, Op)
                End If
            End If

        End If

    End Sub


End Class
End Namespace
