' Runs the REGROUPE procedure: it reads a grouping variable from the attribute table of the
' selected map layer, stores each feature's value of that variable in the feature's mGroupes list,
' then asks the CartesControl to build groups, a new map, or both from it. Options come from a
' MyProc, and progress goes out through the Infolog event; the control's AffichePanel messages are
' relayed there only while grouping runs. When grouping produced a map at Prefix, optional
' embedded scripts aggregate variables and sort that map, and then the original map is reopened
' and redrawn. Any failure leaves SetProcOptions as an InvalidCastException carrying only the
' message.
Imports SELRAZO.Config
Imports SELRAZO.Utilities

Namespace Procedures
Public Class ClasseProcREGROUPE

    Public Event Infolog(ByVal Info As String)

    Private mCC As CartesControl
    ''' <summary>
    ''' Prefix is the destination path without its .msh extension, set from GROUPE PREFIX or SAVEAS
    ''' NOM; if neither applies it keeps its earlier value, Nothing on a new instance. Var holds the
    ''' grouping variable name.
    ''' </summary>
    Private Prefix As String, MSH As String, Var As String
    ''' <summary>
    ''' IsGroupe and IsFond mirror the CREEGROUPE and CREEFOND arguments of GROUPE and are passed to
    ''' CreeGroupeFromVariable; IsFond also decides whether PREFIX is read.
    ''' </summary>
    Private IsGroupe As Boolean
    Private IsFond As Boolean
    Private IsRedraw As Boolean

    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub

    ''' <summary>
    ''' Checks run in this order: GROUPE present, optional map opening, a selected layer with a
    ''' table, the variable, the destination path. A missing GROUPE, layer or table only logs an
    ''' ERREUR line and returns normally, while a failed check throws.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim HeureD As DateTime = Now()
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc REGROUPE, " & HeureD.ToLongDateString & " " & HeureD.ToLongTimeString)
        onInfoLog("")
        ' Redraw at the end is on by default and turned off by giving NOREDRAW.
        IsRedraw = Not P.Item("NOREDRAW").IsInit
        Try
            If P.Item("GROUPE").IsInit Then
                'Lecture des options

                IsFond = P.Item("GROUPE").Args("CREEFOND").IsInit
                IsGroupe = P.Item("GROUPE").Args("CREEGROUPE").IsInit


                ' A map named in FICHIERMSH is checked on disk and opened first; without it the
                ' procedure works on whatever layer is already selected in the control.
                If P.Item("FICHIERMSH").IsInit AndAlso P.Item("FICHIERMSH").Args("NOM").IsInit Then
                    MSH = RenvoiFichier(P.Item("FICHIERMSH").Args("NOM").GetString(""), ".msh")
                    If IO.File.Exists(MSH) = False Then
                        Throw New MyErreurException("Le fond de carte " & P.Item("FICHIERMSH").Args("NOM").GetString("") & " n'existe pas !", P.Item("FICHIERMSH"))
                    End If
                    mCC.OuvreMSH(MSH)
                End If

                Dim Fond As Base.Divers.IAttributable = mCC.GetIAttributableSelected()


                If Fond IsNot Nothing Then
                    If Not Fond.TableSELRAZO Is Nothing Then
                        Dim FileOrigInit As String = Fond.TableSELRAZO.Fichier
                        ' Replaces the extension of the table path with .msh. This is
                        ' the map reopened once grouping is done.
                        FileOrigInit = IO.Path.ChangeExtension(FileOrigInit, ".msh")

                        ' GetString("") gives an empty name when VAR is missing, and that name
                        ' still has to pass the VariableExiste check below.
                        Var = P.Item("GROUPE").Args("VAR").GetString("")

                        'Vérif que la variable saisie est bien dans la table du fffond de carte
                        If Fond.TableSELRAZO.VariablesAttributs.VariableExiste(Var) = -1 Then
                            Throw New MyErreurException("La variable " & Var & " n'est pas dans la table !", P.Item("GROUPE"))
                        End If

                        'Vérif que le prefix est bien valide
                        If P.Item("GROUPE").Args("PREFIX").IsInit And IsFond Then
                            Prefix = RenvoiFichier(P.Item("GROUPE").Args("PREFIX").GetString(""), ".msh")
                            ' Cuts off the .msh asked of RenvoiFichier so later steps can append
                            ' .selrazo or test the map with FondCarteExist.
                            Prefix = Prefix.Substring(0, Prefix.Length - 4)
                            If Not IsValidePathMSHorSELRAZO(Prefix) Then
                                Throw New MyErreurException("Le prefix " & P.Item("GROUPE").Args("PREFIX").GetString("") & " n'est pas un chemin valide !", P.Item("GROUPE"))
                            End If
                        ElseIf P.Item("SAVEAS").IsInit And IsGroupe Then
                            If P.Item("SAVEAS").Args("NOM").IsInit Then
                                Prefix = RenvoiFichier(P.Item("SAVEAS").Args("NOM").GetString(""), ".msh")
                                ' Same cut as above: C:\cartes\dep.msh becomes C:\cartes\dep.
                                Prefix = Prefix.Substring(0, Prefix.Length - 4)
                                If Not IsValidePathMSHorSELRAZO(Prefix) Then
                                    Throw New MyErreurException("Le prefix " & P.Item("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P.Item("GROUPE"))
                                End If
                            End If
                        End If
                        Fond.TableSELRAZO.CloseTable()
                        ' Column index of Var, used to pick the value out of each text row read
                        ' below.
                        Dim i = Fond.TableSELRAZO.VariablesAttributs.IndiceVariable(Var)

                        ' The three layer kinds are handled alike: for each non-null feature the
                        ' table row at its position in the file is read, and the value in column i
                        ' is added to its mGroupes unless already there, so a value is stored once
                        ' per feature. Any other layer kind throws.
                        If TypeOf (Fond) Is Carte.Base.MyCartes Then
                            Dim CL As Base.MyCartes
                            Dim CMy As Base.MyCarte
                            CL = Fond
                            For j = 0 To CL.Count - 1
                                CMy = CL(j)
                                If CMy IsNot Nothing Then
                                    Dim LV = Fond.TableSELRAZO.RecupLigneTexte(CMy.IndexPostionDansFichier)
                                    ' Empty values are skipped, so a feature with no value gets no
                                    ' group.
                                    If LV(i) <> "" Then
                                        If Not CMy.mGroupes.Contains(LV(i)) Then CMy.mGroupes.Add(LV(i))
                                    End If
                                End If
                            Next
                        ElseIf TypeOf (Fond) Is Carte.Couches.Polygones.MyPolygones Then
                            Dim PL As Couches.Polygones.MyPolygones
                            Dim PMy As Couches.Polygones.MyPolygone
                            PL = Fond
                            For j = 0 To PL.Count - 1
                                PMy = PL(j)
                                If PMy IsNot Nothing Then
                                    Dim LV = Fond.TableSELRAZO.RecupLigneTexte(PMy.IndexPostionDansFichier)
                                    ' Here values are added without an empty-value test, so an
                                    ' empty string is added like any other value.
                                    If Not PMy.mGroupes.Contains(LV(i)) Then PMy.mGroupes.Add(LV(i))
                                End If
                            Next
                        ElseIf TypeOf (Fond) Is Carte.Couches.Points.MyVilles Then
                            Dim Pt As Couches.Points.MyVilles
                            Dim PMy As Couches.Points.MyVille
                            Pt = Fond
                            For j = 0 To Pt.Count - 1
                                PMy = Pt(j)
                                If PMy IsNot Nothing Then
                                    Dim LV = Fond.TableSELRAZO.RecupLigneTexte(PMy.IndexPostionDansFichier)
                                    If LV(i) <> "" Then
                                        If Not PMy.mGroupes.Contains(LV(i)) Then PMy.mGroupes.Add(LV(i))
                                    End If
                                End If
                            Next
                        Else
                            Throw New MyErreurException("La Proc REGROUPE ne gère que les couches de polygônes !", P.Item("FICHIERMSH"))

                        End If

                        ' The handler relays the control's panel messages to Infolog during
                        ' grouping only. Finally detaches it even when grouping throws; otherwise
                        ' a later run on the same control would attach a second handler and log
                        ' each message twice.
                        AddHandler mCC.AffichePanel, AddressOf onAffichePanel
                        Try
                            mCC.CreeGroupeFromVariable(Fond, Var, IsGroupe, IsFond, Prefix)
                        Finally
                            RemoveHandler mCC.AffichePanel, AddressOf onAffichePanel
                        End Try
                        Fond.TableSELRAZO.CloseTable()
                        ' Aggregation and sorting run only when groups were asked for and a map
                        ' exists at Prefix after grouping.
                        If IsGroupe And Carte.Formats.MSH.MyMSHInfo.FondCarteExist(Prefix) Then
                            If P.Item("SAVEAS").Args("VARAGGREGEES").IsInit Then

                                ' The embedded StatsRegroupe script is filled by plain text
                                ' replacement: ##CLASS## gets the grouping variable, and
                                ' ##SOURCE##, ##TEMPTABLE## and ##DESTINATION## get library.name
                                ' forms of the source table, a free temporary .selrazo file and
                                ' Prefix.
                                Dim AS1 = System.Reflection.Assembly.GetExecutingAssembly
                                Dim Stream1 As IO.Stream = AS1.GetManifestResourceStream("SELRAZO.Carte.PGM.StatsRegroupe.mat")
                                Dim SR As New IO.StreamReader(Stream1)
                                Dim Prog As String = SR.ReadToEnd : SR.Close()

                                Prog = Prog.Replace("##CLASS##", Var)
                                Prog = Prog.Replace("##SOURCE##", Get_Librairie_Dot_Nom_FromFile(Fond.TableSELRAZO.Fichier))
                                Dim FctRA As String = GetFreeFile("TEMP", "_StatsRegroupe", ".selrazo")
                                Prog = Prog.Replace("##TEMPTABLE##", Get_Librairie_Dot_Nom_FromFile(FctRA))
                                Prog = Prog.Replace("##DESTINATION##", Get_Librairie_Dot_Nom_FromFile(Prefix))
                                Prog = Prog.Replace("##VARIABLES##", P.Item("SAVEAS").Args("VARAGGREGEES").GetString(""))
                                If P.Item("SAVEAS").Args("KEEP").IsInit Then
                                    Prog = Prog.Replace("##KEEP##", P.Item("SAVEAS").Args("KEEP").GetString(""))
                                Else
                                    ' Without KEEP the placeholder is replaced by nothing, so no
                                    ' marker text reaches the compiled script.
                                    Prog = Prog.Replace("##KEEP##", "")
                                End If
                                mCC.onCompile(Prog, True)
                            End If

                            ' SORTBY names are checked against the grouped table Prefix.selrazo. A
                            ' missing name only warns and skips the sort; the rest of the step
                            ' still runs. Splitting on single spaces turns doubled spaces into
                            ' empty names, and those are checked too.
                            If P.Item("SAVEAS").Args("SORTBY").IsInit And Carte.Formats.MSH.MyMSHInfo.FondCarteExist(Prefix) Then
                                Dim OK As Boolean = True
                                Dim Tnew As New Data.MyTable
                                Tnew.Fichier = Prefix & ".selrazo"
                                Dim St = P.Item("SAVEAS").Args("SORTBY").GetString("")
                                Dim Vars As String() = St.Split(" ")
                                For Each V In Vars
                                    If Tnew.VariablesAttributs.VariableExiste(V) = -1 Then
                                        onInfoLog("ATTENTION:" & vbTab & "La variable " & V & " n'est pas dans la table, le fond de carte ne sera pas trié !")
                                        OK = False
                                    End If
                                Next
                                ' The TriMSH script gets the map at Prefix as ##SOURCE##, a free
                                ' temporary .msh and the raw SORTBY text. Unlike the aggregation
                                ' script, it is compiled with a third argument True.
                                If OK Then
                                    Dim AS1 = System.Reflection.Assembly.GetExecutingAssembly
                                    Dim Stream1 As IO.Stream = AS1.GetManifestResourceStream("SELRAZO.Carte.PGM.TriMSH.mat")
                                    Dim SR As New IO.StreamReader(Stream1)
                                    Dim Prog As String = SR.ReadToEnd : SR.Close()
                                    Prog = Prog.Replace("##SOURCE##", Get_Librairie_Dot_Nom_FromFile(Prefix))
                                    Dim CompoTMP As String = GetFreeFile("TEMP", "_TriMSH", ".msh")
                                    Prog = Prog.Replace("##TEMPMSH##", Get_Librairie_Dot_Nom_FromFile(CompoTMP))
                                    Prog = Prog.Replace("##SORTBY##", St)
                                    mCC.onCompile(Prog, True, True)
                                    onInfoLog("NOTE:" & vbTab & "Fond de carte trié par " & St)
                                End If
                            End If

                        End If
                        ' Reopens the map named by the source table path with .msh. The selection
                        ' is then read again, so the redraw acts on the layer now shown.
                        mCC.OuvreMSH(FileOrigInit)
                        Fond = mCC.GetIAttributableSelected
                        If (IsRedraw And Fond IsNot Nothing) Then
                            Fond.Redraw()
                            mCC.mCarte.RedrawBMPFinal()
                            mCC.P.Invalidate()
                        End If
                    Else
                        onInfoLog("ERREUR:" & vbTab & "Le fond de carte " & Fond.NomCouche & " ne contient pas de données")
                    End If
                Else
                    onInfoLog("ERREUR:" & vbTab & "Vous devez ouvrir un fond de carte avant d'utiliser la Proc REGROUPE")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc REGROUPE")
            End If

        Catch ex As MyErreurException
            Throw New InvalidCastException(ex.Message)
        Catch ex As MyAttentionException
            Throw New InvalidCastException(ex.Message)
        Catch ex As Exception
            Throw New InvalidCastException(ex.Message)
        End Try
        Dim MsgFin As String = "NOTE:" & vbTab & "Fin de la Proc REGROUPE, le traitement a pris : " & Fonctions.FormatIntervalTemps(System.DateTime.Now.Subtract(HeureD))
        onInfoLog("")
        onInfoLog(MsgFin)
        onInfoLog("")

    End Sub
    ''' <summary>
    ''' Error for a check that stops the procedure. Given an option, the message becomes two lines:
    ''' for GROUPE, "ERREUR:&lt;tab&gt;Option GROUPE. Le traitement va être interrompu." followed by
    ''' "ERREUR:&lt;tab&gt;" and the message.
    ''' </summary>
    Private Class MyErreurException : Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

    End Class
    ''' <summary>
    ''' Same layout with ATTENTION lines saying processing continues; SetProcOptions still turns it
    ''' into an InvalidCastException.
    ''' </summary>
    Private Class MyAttentionException : Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

    End Class


    ''' <summary>
    ''' Relays one panel message indented by two tabs, with a blank line after the message of Index
    ''' 3. Sender and Mode are not used.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As Base.Divers.ICarte, ByVal Index As Short, ByVal Text As String, ByVal Mode As Base.Divers.ModeDonneesPanel)

        onInfoLog(vbTab & vbTab & Text)
        If Index = 3 Then onInfoLog("")
    End Sub

    ''' <summary>
    ''' Every log line of the class goes through here; with no subscriber to Infolog the line is
    ''' dropped.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub

End Class
End Namespace
