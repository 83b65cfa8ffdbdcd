' Runs the REGROUPE procedure on a base map layer, grouping its zones by the value of one table
' variable. SetProcOptions reads the parsed options, optionally opens a base map, and tags each
' item of the selected layer with its value. It then hands the layer to CreeGroupeFromVariable,
' which writes the merged map and/or one map per value. Afterwards it may compile embedded scripts
' for aggregation and sorting, reopens the source map and redraws. Progress and results leave only
' through the Infolog event, and failures surface as InvalidCastException.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Data

Namespace Procedures

    Partial Public Class ClasseProcREGROUPE

        ''' <summary>
        ''' Signature of the Infolog event; each call carries one log line, often prefixed with
        ''' NOTE, ATTENTION or ERREUR and a tab.
        ''' </summary>
        Public Delegate Sub InfologEventHandler(ByVal Info As String)

        Public Event Infolog As InfologEventHandler

        ''' <summary>
        ''' Map control used throughout to open base maps, read the selected layer, compile scripts
        ''' and redraw.
        ''' </summary>
        Private mCC As CartesControl

        ''' <summary>
        ''' These fields are not reset between runs, except Prefix, which is cleared before it is
        ''' assigned by PREFIX+CREEFOND or SAVEAS+CREEGROUPE; otherwise it stays Nothing.
        ''' </summary>
        Private Prefix As String
        ''' <summary>
        ''' Full path of the base map opened from FICHIERMSH; kept after the run.
        ''' </summary>
        Private MSH As String
        Private Var As String
        Private IsGroupe As Boolean
        Private IsFond As Boolean
        Private IsRedraw As Boolean


        ''' <summary>
        ''' Gr is stored, not copied, so every later call acts on the caller's control.
        ''' </summary>
        Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        ''' <summary>
        ''' Entry point for one REGROUPE run, where P maps option names to their parsed values and
        ''' arguments. It logs the start time so that the closing note can report the total
        ''' duration.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim mDateDebut As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc REGROUPE, " & mDateDebut.ToLongDateString() & " " & mDateDebut.ToLongTimeString())
            onInfoLog("")
            ' Unlike RAPPORTSTAT, NOREDRAW is read here once for the whole proc.
            IsRedraw = Not (P("NOREDRAW").IsInit)
            Try
                ' Everything requires the GROUPE option. Without it, an error is logged but not
                ' thrown.
                If P("GROUPE").IsInit Then
                    ' CREEFOND and CREEGROUPE are independent flags, and when both are set both
                    ' kinds of output are produced.
                    IsFond = P("GROUPE").Args("CREEFOND").IsInit
                    IsGroupe = P("GROUPE").Args("CREEGROUPE").IsInit

                    ' Opens the given base map first; otherwise the layer already selected is
                    ' used. The selection is read afterwards, so it reflects this file.
                    If P("FICHIERMSH").IsInit AndAlso P("FICHIERMSH").Args("NOM").IsInit Then
                        MSH = Selrazo.Config.Fonctions.RenvoiFichier(P("FICHIERMSH").Args("NOM").GetString(""), ".msh", False)
                        ' A missing file aborts the run with an error that names the FICHIERMSH
                        ' option.
                        If Not IO.File.Exists(MSH) Then Throw New MyErreurException("Le fond de carte " & P("FICHIERMSH").Args("NOM").GetString("") & " n'existe pas !", P("FICHIERMSH"))
                        mCC.OuvreMSH(MSH, "", False)
                    End If

                    Dim mCTF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected
                    If mCTF IsNot Nothing Then
                        If mCTF.TableSELRAZO IsNot Nothing Then

                            ' The map path is derived from the table path by swapping the
                            ' extension, which relies on the map and its table sharing a base
                            ' name; it is used to reopen the source at the end.
                            Dim fichierPRJ As String = mCTF.TableSELRAZO.Fichier
                            fichierPRJ = IO.Path.ChangeExtension(fichierPRJ, ".msh")

                            Var = P("GROUPE").Args("VAR").GetString("")
                            ' An unknown variable aborts before any table read or file write.
                            If Not mCTF.TableSELRAZO.VariablesAttributs.VariableExiste(Var) Then Throw New MyErreurException("La variable " & Var & " n'est pas dans la table !", P("GROUPE"))

                            ' PREFIX is used only with CREEFOND; failing that, SAVEAS NOM is used
                            ' only with CREEGROUPE. The result is a full path without extension.
                            Prefix = Nothing
                            If P("GROUPE").Args("PREFIX").IsInit And IsFond Then
                                Prefix = Selrazo.Config.Fonctions.RenvoiFichier(P("GROUPE").Args("PREFIX").GetString(""), ".msh", False)
                                Prefix = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Prefix)
                                If Not Selrazo.Config.Fonctions.IsValidePathMSHorSELRAZO(Prefix) Then Throw New MyErreurException("Le prefix " & P("GROUPE").Args("PREFIX").GetString("") & " n'est pas un chemin valide !", P("GROUPE"))
                            ElseIf P("SAVEAS").IsInit And IsGroupe AndAlso P("SAVEAS").Args("NOM").IsInit Then
                                Prefix = Selrazo.Config.Fonctions.RenvoiFichier(P("SAVEAS").Args("NOM").GetString(""), ".msh", False)
                                Prefix = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Prefix)
                                If Not Selrazo.Config.Fonctions.IsValidePathMSHorSELRAZO(Prefix) Then Throw New MyErreurException("Le prefix " & P("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P("GROUPE"))
                            End If

                            ' Closed here and again after grouping, so that the table is not left
                            ' open between steps.
                            mCTF.TableSELRAZO.CloseTable()
                            ' Column index of Var in each row array returned by RecupLigneTexte.
                            Dim NumVar As Integer = mCTF.TableSELRAZO.VariablesAttributs.IndiceVariable(Var)
                            For index As Integer = 0 To mCTF.Count - 1
                                Dim mCI As MyCoucheItemFactory = mCTF(index)
                                If mCI IsNot Nothing Then
                                    ' Row of the source table matching this item, located through
                                    ' its position in the file.
                                    Dim mListeValeur As String() = mCTF.TableSELRAZO.RecupLigneTexte(mCI.IndexPostionDansFichier)
                                    ' Each item receives its row's value for the variable, added
                                    ' only if not already present, so repeated runs add no
                                    ' duplicates. Groupes must be a List(Of String) at runtime or
                                    ' DirectCast throws.
                                    If Not DirectCast(mCI.Groupes, List(Of String)).Contains(mListeValeur(NumVar)) Then DirectCast(mCI.Groupes, List(Of String)).Add(mListeValeur(NumVar))
                                End If
                            Next

                            ' This check runs after Groupes has been filled, so when it throws
                            ' those additions remain.
                            If IsGroupe And Not (mCTF.TypeParent = Fonctions.TypeDeParent.Carte Or mCTF.TypeParent = Fonctions.TypeDeParent.Polygone) Then Throw New MyErreurException("La Proc REGROUPE ne gère que les couches de polygônes !", P("FICHIERMSH"))

                            ' Progress lines from the grouping are forwarded to the log only while
                            ' CreeGroupeFromVariable runs.
                            If P("SHOWLOG").IsInit Then
                                ' Attached before the Try and detached in its Finally, so a
                                ' failing grouping cannot leave the handler attached; a leftover
                                ' handler would log every line twice on the next run.
                                AddHandler mCC.AfficheRegroupe, AddressOf onAfficheRegroupe
                            End If
                            Try
                                ' Returns at once when no Prefix was set or neither flag is on, so
                                ' the rest of the run still goes ahead.
                                CreeGroupeFromVariable(mCTF, Var, IsGroupe, IsFond, Prefix)
                            Finally
                                If P("SHOWLOG").IsInit Then
                                    RemoveHandler mCC.AfficheRegroupe, AddressOf onAfficheRegroupe
                                End If
                            End Try

                            ' Closed again because the grouping read rows from this table.
                            mCTF.TableSELRAZO.CloseTable()

                            ' Aggregation and sorting apply only when grouping produced a base map
                            ' at Prefix.
                            If IsGroupe And MyMSHInfo.FondCarteExist(Prefix) Then
                                ' The embedded script template gets its placeholders replaced: the
                                ' grouping variable, source table, a free temp table, the
                                ' destination and the aggregated variables. KEEP becomes blank
                                ' when absent.
                                If P("SAVEAS").Args("VARAGGREGEES").IsInit Then
                                    ' The script resource is read from this assembly in full, and
                                    ' the reader is closed before the placeholders are
                                    ' substituted.
                                    Dim mEO As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                                    Dim mmSt As System.IO.Stream = mEO.GetManifestResourceStream("Selrazo.Carte.PGM.StatsRegroupe.mat")
                                    Dim monStreamReader As New System.IO.StreamReader(mmSt)
                                    Dim mZone As String = monStreamReader.ReadToEnd()
                                    monStreamReader.Close()
                                    mZone = mZone.Replace("##CLASS##", Var)
                                    mZone = mZone.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mCTF.TableSELRAZO.Fichier))
                                    ' A free temporary table name is taken for each run so the
                                    ' script has scratch space that clashes with no existing file.
                                    Dim fichierTemp As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_StatsRegroupe", ".selrazo")
                                    mZone = mZone.Replace("##TEMPTABLE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(fichierTemp))
                                    mZone = mZone.Replace("##DESTINATION##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Prefix))
                                    mZone = mZone.Replace("##VARIABLES##", P("SAVEAS").Args("VARAGGREGEES").GetString(""))
                                    If P("SAVEAS").Args("KEEP").IsInit Then
                                        mZone = mZone.Replace("##KEEP##", P("SAVEAS").Args("KEEP").GetString(""))
                                    Else
                                        mZone = mZone.Replace("##KEEP##", "")
                                    End If
                                    ' Compiles and runs the filled aggregation script through the
                                    ' map control.
                                    mCC.onCompile(mZone, True)
                                End If

                                ' SORTBY is a space-separated list. Every name must exist in the
                                ' new table; one missing name logs a warning and skips the sort
                                ' entirely.
                                If P("SAVEAS").Args("SORTBY").IsInit And MyMSHInfo.FondCarteExist(Prefix) Then
                                    ' Starts true and is only ever cleared, so a single missing
                                    ' name is enough to stop the sort.
                                    Dim SortVarExist As Boolean = True
                                    Dim TableMSH As New MyTable
                                    TableMSH.Fichier = Prefix & ".selrazo"
                                    Dim VariablesEnString As String = P("SAVEAS").Args("SORTBY").GetString("")
                                    ' Example: "POP  ZONE" splits into {"POP", "ZONE"}, since
                                    ' RemoveEmptyEntries drops the empty entry left by the double
                                    ' space.
                                    Dim ListeVar() As String = VariablesEnString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                    ' The loop does not stop at the first missing name, so every
                                    ' missing name gets its own warning.
                                    For index As Integer = 0 To ListeVar.Length - 1
                                        Dim NomVariable As String = ListeVar(index)
                                        If Not TableMSH.VariablesAttributs.VariableExiste(NomVariable) Then
                                            onInfoLog("ATTENTION:" & vbTab & "La variable " & NomVariable & " n'est pas dans la table, le fond de carte ne sera pas trié !")
                                            SortVarExist = False
                                        End If
                                    Next
                                    If SortVarExist Then
                                        Dim mEO1 As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                                        Dim mmSt1 As System.IO.Stream = mEO1.GetManifestResourceStream("Selrazo.Carte.PGM.TriMSH.mat")
                                        Dim monStreamReader1 As New System.IO.StreamReader(mmSt1)
                                        Dim mZone1 As String = monStreamReader1.ReadToEnd()
                                        monStreamReader1.Close()
                                        mZone1 = mZone1.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Prefix))
                                        Dim fichierTemp1 As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_TriMSH", ".msh")
                                        mZone1 = mZone1.Replace("##TEMPMSH##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(fichierTemp1))
                                        mZone1 = mZone1.Replace("##SORTBY##", VariablesEnString)
                                        ' The sort script receives the SORTBY text unchanged, with
                                        ' the same spacing the user typed.
                                        mCC.onCompile(mZone1, True, True)
                                        onInfoLog("NOTE:" & vbTab & "Fond de carte trié par " & VariablesEnString)
                                    End If
                                End If
                            End If

                            ' Reopens the source base map derived above, not the new one. The
                            ' selection is fetched again because reopening replaces it.
                            mCC.OuvreMSH(fichierPRJ, "", False)
                            ' The earlier layer reference no longer matches the reopened map, so
                            ' the redraw must use this one.
                            mCTF = mCC.GetCoucheFactorySelected

                            ' Redraw order: the layer first, then the final map bitmap, then the
                            ' panel invalidation that repaints the screen.
                            If IsRedraw And Not mCTF Is Nothing Then
                                mCTF.ReDrawIA()
                                mCC.mCarte.RedrawBMPFinal()
                                mCC.P.Invalidate()
                            End If
                        Else
                            ' This branch is reached only when mCTF is not Nothing, so NomCouche
                            ' can be read.
                            onInfoLog("ERREUR:" & vbTab & "Le fond de carte " & mCTF.NomCouche & " ne contient pas de données")
                        End If
                    Else
                        onInfoLog("ERREUR:" & vbTab & "Vous devez ouvrir un fond de carte avant d'utiliser la Proc REGROUPE")
                    End If
                Else
                    onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc REGROUPE")
                End If
            Catch ex As MyErreurException
                ' All three handlers rethrow as InvalidCastException carrying only the message, so
                ' callers see a single exception type, and the original type and inner exception
                ' are not passed on.
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                Throw New InvalidCastException(ex.Message)
            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            End Try

            ' The end-of-proc note is logged only when no exception escaped.
            Dim mDateFin As Date = DateTime.Now
            ' Elapsed time from the start stamp, formatted by FormatIntervalTemps for the closing
            ' note.
            Dim mDureeTotale As TimeSpan = mDateFin.Subtract(mDateDebut)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc REGROUPE, le traitement a pris : " & Fonctions.FormatIntervalTemps(mDureeTotale))
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Groups the zones of IA by their value of Var. CREEGROUPE (IsGroupe) merges each group
        ''' into one zone and writes the new base map Prefix (.msh, .msx and a .selrazo whose ID
        ''' and Var columns hold the group's value). CREEFOND (IsFond) writes one base map per
        ''' value, Prefix_value, with the zones and table rows of that group.
        ''' </summary>
        Private Sub CreeGroupeFromVariable(ByVal IA As Couches.MyCoucheFactory, ByVal Var As String, ByVal IsGroupe As Boolean, ByVal IsFond As Boolean, ByVal Prefix As String)
            ' In VB a Nothing string compares equal to "", so when neither PREFIX nor SAVEAS set a
            ' Prefix, nothing is written.
            If Prefix = "" Or Not (IsGroupe Or IsFond) Then Exit Sub
            Dim Table As MyTable = IA.TableSELRAZO
            Dim Vars As Parseur.MyVariables = Table.VariablesAttributs
            ' Index used to pick the group value out of every row array L.
            Dim NumVar As Integer = Vars.IndiceVariable(Var)
            ' The groups keep the order of the first zone of each value.
            Dim Groupes As New List(Of String)
            ' Membres and Lignes are both keyed by the group value and filled in parallel, so for
            ' a given value the nth zone matches the nth table row.
            Dim Membres As New Dictionary(Of String, List(Of Base.MyCarte))
            Dim Lignes As New Dictionary(Of String, List(Of String()))
            For index As Integer = 0 To IA.Count - 1
                Dim It As MyCoucheItemFactory = IA(index)
                If It Is Nothing Then Continue For
                ' Example: values A, B, A give Groupes {A, B}, with two zones and two rows under A
                ' and one of each under B.
                Dim L() As String = Table.RecupLigneTexte(It.IndexPostionDansFichier)
                Dim Valeur As String = L(NumVar)
                If Not Membres.ContainsKey(Valeur) Then
                    Groupes.Add(Valeur)
                    Membres.Add(Valeur, New List(Of Base.MyCarte))
                    Lignes.Add(Valeur, New List(Of String()))
                End If
                ' Points are loaded before they are cloned, so the copy holds the zone's geometry.
                It.OpenPTS()
                Dim C As New Base.MyCarte With {.Parent = mCC.mCarte}
                C.Identifiant = It.Identifiant
                ' Items must be MyCarte or MyPolygone; any other type makes CType throw.
                If TypeOf It Is Base.MyCarte Then
                    ' Cloned points keep the source layer untouched by the merge and the saves.
                    C.mPts = CType(It, Base.MyCarte).mPts.Clone
                Else
                    C.mPts = CType(It, MyPolygone).mPts.Clone
                End If
                Membres(Valeur).Add(C)
                Lignes(Valeur).Add(L)
            Next
            Table.CloseTable()

            Dim MIG As New MyMIGtoMSH
            If IsGroupe Then
                Dim NewCs As New Base.MyCartes
                NewCs.Projection = IA.Projection
                NewCs.Back = IA.Back
                For g As Integer = 0 To Groupes.Count - 1
                    ' NbZones counts down as Groupes.Count - g; with two groups it sends 2 and
                    ' then 1, so onAfficheRegroupe skips the last group's line.
                    mCC.onAfficheRegroupe(mCC.mCarte, 1, "Regroupement de " & Var & " = " & Groupes(g), Base.Divers.ModeDonneesPanel.Normal, Groupes.Count - g)
                    Dim Grp As New Base.MyCartes
                    Dim AReg As New Base.MyCartes
                    For Each C As Base.MyCarte In Membres(Groupes(g))
                        ' Both lists get fresh clones, so the merge never alters Membres, and the
                        ' CREEFOND branch below still receives the unmerged zones.
                        Grp.Add(C.Clone, False)
                        AReg.Add(C.Clone, False)
                    Next
                    Dim Z As Base.MyCarte
                    If AReg.Count > 1 Then
                        ' Only groups with more than one zone are merged, and the first zone of
                        ' the result becomes the group's zone.
                        Z = New Base.Regroupement.MyRegroupe().GetExecute(Grp, AReg)(0)
                    Else
                        ' A single zone is used as it is, since Grp holds only that clone.
                        Z = Grp(0)
                    End If
                    ' The zone takes the group value as its identifier, which matches the ID
                    ' column written below.
                    Z.Identifiant = Groupes(g)
                    NewCs.Add(Z, False)
                Next
                ' Bounds are computed once every group zone has been added.
                NewCs.SetOrigineBounds()
                MIG.SaveSansSELRAZO(Prefix & ".msh", NewCs, True)
                Dim T As New MyTable
                T.NouveauFichier = Prefix & ".selrazo"
                Dim V As New Parseur.MyVariables
                ' ID is a text column of width 64; the clone of Var keeps the source column's
                ' definition.
                V.Add("ID", Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
                V.Add(CType(Vars.Variable(Var).Clone, Parseur.MyVariable))
                T.InitTab(V)
                For Each Valeur As String In Groupes
                    ' The two values follow the column order ID, Var, so both hold the group
                    ' value: one row per group, in Groupes order.
                    V.SetValues(New String() {Valeur, Valeur})
                    T.RempliTab(V, True)
                Next
                ' RempliFin ends the filling after the last row, and only then is the table
                ' closed.
                T.RempliFin()
                T.CloseTable()
                onInfoLog("NOTE:" & vbTab & Groupes.Count.ToString & " zones regroupées par " & Var & " dans " & Prefix & ".msh")
            End If
            If IsFond Then
                For Each Valeur As String In Groupes
                    ' Each file name is Prefix, an underscore, then Valeur passed through
                    ' GetValideNomFichier.
                    Dim Nom As String = Prefix & "_" & Selrazo.Config.Fonctions.GetValideNomFichier(Valeur)
                    Dim NewCs As New Base.MyCartes
                    NewCs.Projection = IA.Projection
                    NewCs.Back = IA.Back
                    For Each C As Base.MyCarte In Membres(Valeur)
                        ' Unlike the merge above, the zones from Membres are added directly
                        ' without cloning.
                        NewCs.Add(C, False)
                    Next
                    NewCs.SetOrigineBounds()
                    ' A new writer is made for each output file.
                    MIG = New MyMIGtoMSH
                    MIG.SaveSansSELRAZO(Nom & ".msh", NewCs, True)
                    Dim T As New MyTable
                    T.NouveauFichier = Nom & ".selrazo"
                    ' A clone of the full source column set, so each stored row L can be passed to
                    ' SetValues without remapping.
                    Dim V As Parseur.MyVariables = CType(Vars.Clone, Parseur.MyVariables)
                    T.InitTab(V)
                    For Each L As String() In Lignes(Valeur)
                        V.SetValues(L)
                        T.RempliTab(V, True)
                    Next
                    T.RempliFin()
                    T.CloseTable()
                    onInfoLog("NOTE:" & vbTab & "Fond de carte " & Nom & ".msh créé (" & Var & " = " & Valeur & ")")
                Next
            End If
        End Sub

        ''' <summary>
        ''' Handler for the control's AfficheRegroupe event while SHOWLOG is on; it forwards the
        ''' text indented by two tabs.
        ''' </summary>
        Public Sub onAfficheRegroupe(ByVal Sender As Base.Divers.ICarte, ByVal Index As Short, ByVal Text As String, ByVal Mode As Base.Divers.ModeDonneesPanel, ByVal NbZones As Integer)
            ' Lines are logged only when more than one zone is involved. A blank line follows
            ' index 3.
            If NbZones > 1 Then
                onInfoLog(vbTab & vbTab & Text)
                ' When Index is 3, a blank line is written after the text.
                If Index = 3 Then onInfoLog("")
            End If
        End Sub

        ''' <summary>
        ''' Single outlet for log lines; with no subscriber to Infolog, the lines are dropped.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

        ''' <summary>
        ''' Error that stops the run. With an option, its message is two ERREUR lines: the first
        ''' names the option and says processing stops, the second holds the detail.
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
        ''' Warning counterpart with ATTENTION lines saying processing continues; SetProcOptions
        ''' rethrows it like any other exception.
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
