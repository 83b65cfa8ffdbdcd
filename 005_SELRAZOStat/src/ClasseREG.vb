' Fits a least-squares linear regression, and optionally a forward stepwise search, on columns of
' a table named in a procedure call, and writes tables of residuals, estimates and stepwise
' models. SetProcOptions checks the options and extracts the Y, X, index and category columns into
' temporary tables through the Compile and CopieFicSansDecomp events. It then calls REGRESS and
' GestionSORTIES, and resets the instance afterwards. REGRESS builds the design table with
' Create_Tableau_X, then runs Stepwise and REG, both of which write their matrices into the shared
' table fields. GestionSORTIES reads those fields, so it has to run after REG on the same
' instance.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Fonctions.FonctionsDivers
Imports Selrazo.Data
Imports Selrazo.Data.Fonctions.m_OperationsTables
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions.m_OperationsClasseMatrices
Imports Selrazo.Matrice.Fonctions.m_AnaNum_ClasseMatrices
Imports Selrazo.Stat.Fonctions.FonctionsStat


''' <summary>
''' Analyse de regression et stepwise
''' </summary>
Public Class ClasseREG
    ''' <summary>
    ''' X is the design table; REGRESS points it at temp.REG_X2, which Create_Tableau_X builds, and
    ''' both Stepwise and REG read its columns.
    ''' </summary>
    Private X As New MyTable, Xc As New MyTable, XTemp As New MyTable
    ''' <summary>
    ''' Y holds the single response column and Moda the category columns. H receives the full hat
    ''' matrix computed by REG.
    ''' </summary>
    Private Y As New MyTable, Moda As New MyTable, H As New MyTable
    ''' <summary>
    ''' Hii is the diagonal of H (leverages), BHat the coefficient column, and YHat the fitted
    ''' values; each is overwritten on every REG call, stepwise fits included.
    ''' </summary>
    Private Hii As New MyTable, BHat As New MyTable, YHat As New MyTable
    Private Yc As New MyTable
    ''' <summary>
    ''' ui holds the residuals Y minus YHat, and Tabinv the inverted matrix whose diagonal gives the
    ''' variance of each estimate.
    ''' </summary>
    Private ui As New MyTable, Xt As New MyTable, Tabinv As New MyTable
    ''' <summary>
    ''' StepW receives one row per stepwise model, Indi the optional row-label column, and ResReg
    ''' the per-row residual diagnostics.
    ''' </summary>
    Private StepW As New MyTable, Indi As New MyTable, ResReg As New MyTable
    Private ResEst As New MyTable, Vars() As String, NbClasses As Integer
    ''' <summary>
    ''' R2Tab, SigTab and IndSel are indexed by stepwise step 1 to X.P - 1, and slot 0 stays unused;
    ''' IndSel holds the column number of X chosen at each step.
    ''' </summary>
    Private SigTab(), R2Tab() As Double, IndSel() As Long, R2Reg As Double
    Private SigReg As Double
    ''' <summary>
    ''' File names of the input and output tables; Init sets them to TEMP.REG_* defaults, and the
    ''' properties below replace them.
    ''' </summary>
    Private FicX As String, FicY As String, FicIndi As String, FicModa As String
    Private FicReg As String, FicEst As String, FicStep As String
    ''' <summary>
    ''' IsCste adds a constant column and drops one reference category per category variable, IsStep
    ''' runs Stepwise, and IsReg runs the final REG and allows the output tables.
    ''' </summary>
    Private IsCste As Boolean, IsStep As Boolean, IsReg As Boolean
    ''' <summary>
    ''' ModaP and IsX record whether category columns and plain X columns were supplied;
    ''' Create_Tableau_X picks its script from them.
    ''' </summary>
    Private ModaP As Boolean, IsX As Boolean
    Public IsResultats As Boolean = False


    ''' <summary>
    ''' Asks the host to copy the KeepVars columns of TabIn into TabOut. With no handler, RaiseEvent
    ''' does nothing, so the temporary input tables would not be built.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    ''' <summary>
    ''' Asks the host to run a script in its table language; the WHERE extracts and the design table
    ''' are built this way.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)

    Public Sub New()
        Init()
    End Sub

    Sub Init()
        ' Default names are used when the caller sets no property; SetProcOptions calls Init again
        ' at the end to restore them.
        FicX = RenvoiFichier("TEMP.REG_X", ".selrazo", False)
        FicY = RenvoiFichier("TEMP.REG_Y", ".selrazo", False)
        FicModa = RenvoiFichier("TEMP.REG_Moda", ".selrazo", False)
        FicIndi = RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)
        FicReg = RenvoiFichier("TEMP.REG_ResReg", ".selrazo", False)
        FicEst = RenvoiFichier("TEMP.REG_ResEstime", ".selrazo", False)
        FicStep = RenvoiFichier("TEMP.REG_StepWise", ".selrazo", False)
        IsX = False
        ModaP = False
        IsCste = True
        IsReg = True
        IsStep = True
    End Sub

    Public WriteOnly Property TabX() As String
        Set(ByVal Value As String)
            FicX = Value
            ' Giving an X table marks plain regressors as present, which Create_Tableau_X checks
            ' before opening or merging temp.REG_X.
            IsX = True
        End Set
    End Property

    Public WriteOnly Property TabY() As String
        Set(ByVal Value As String)
            FicY = Value
        End Set
    End Property

    Public WriteOnly Property TabInd() As String
        Set(ByVal Value As String)
            FicIndi = Value
        End Set
    End Property

    Public WriteOnly Property TabMod() As String
        Set(ByVal Value As String)
            FicModa = Value
            ' Setting a category table switches Create_Tableau_X to the path that builds indicator
            ' columns.
            ModaP = True
        End Set
    End Property

    Public WriteOnly Property TabResReg() As String
        Set(ByVal Value As String)
            FicReg = Value
        End Set
    End Property

    Public WriteOnly Property TabResEst() As String
        Set(ByVal Value As String)
            FicEst = Value
        End Set
    End Property

    Public WriteOnly Property TabStep() As String
        Set(ByVal Value As String)
            FicStep = Value
        End Set
    End Property

    Public WriteOnly Property Constante() As Boolean
        Set(ByVal Value As Boolean)
            IsCste = Value
        End Set
    End Property

    Public WriteOnly Property IsRegression() As Boolean
        Set(ByVal Value As Boolean)
            IsReg = Value
        End Set
    End Property

    Public WriteOnly Property IsStepWise() As Boolean
        Set(ByVal Value As Boolean)
            IsStep = Value
        End Set
    End Property

    Public WriteOnly Property Variables() As String
        Set(ByVal Value As String)
            ' The list is split on single spaces and upper-cased, then stored from index 1, so
            ' Vars(0) stays empty.
            Dim Tab() As String = Split(UCase(Value), " "), i As Integer
            ReDim Vars(0 To UBound(Tab) + 1)
            For i = 0 To UBound(Tab)
                Vars(i + 1) = Tab(i)
            Next
        End Set
    End Property

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim Str As String, TabTemp As New MyTable, srt As String, StrWhere As String
        Dim DeltaTemp As TimeSpan
        Dim i As Integer, j As Integer, T As Integer, V As MyOption, k As Integer, Tab() As String

        If P.Item("TABLE").IsInit Then
            TabTemp.Fichier = RenvoiFichier(P.Item("TABLE").GetString(), ".selrazo", False)
            ' A table with zero rows is reported as not existing, and the procedure stops before
            ' any temporary file is touched.
            If TabTemp.N = 0 Then Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE").GetString() & " n'existe pas") : Return
            If Not P.Item("Y").IsInit Then Throw New InvalidCastException("ERREUR:" & vbTab & "L'option Y est requise pour la Proc REG") : Return
            ' At least one source of regressors is required, either plain X columns or category
            ' columns to expand into indicators.
            If Not (P.Item("X").IsInit Or P.Item("MOD").IsInit) Then Throw New InvalidCastException("ERREUR:" & vbTab & "L'une des options X ou MOD est requise pour la Proc REG") : Return

            IsStepWise = P.Item("STEPWISE").IsInit
            If IsStep Then
                If P.Item("STEPWISE").Args("FICHIER").IsInit Then
                    ' The STEPWISE option may name its output table, otherwise TEMP.REG_STEPWISE
                    ' is used; the stepwise table is opened for writing before the run.
                    TabStep = RenvoiFichier(P.Item("STEPWISE").Args("FICHIER").GetString("TEMP.REG_STEPWISE"), ".selrazo", False)
                Else
                    TabStep = RenvoiFichier("TEMP.REG_STEPWISE", ".selrazo", False)
                End If
                StepW.NouveauFichier = FicStep
            End If
            ' NOREG skips the final fit, and with it every SORTIES table, since GestionSORTIES
            ' exits when IsReg is False.
            IsRegression = Not P.Item("NOREG").IsInit
            Constante = Not P.Item("NOINT").IsInit
            IsX = P.Item("X").IsInit
            ModaP = P.Item("MOD").IsInit

            ' _ALL_ takes every column except the index and Y; with no IND option, column 1 becomes
            ' the index and the other columns but Y the regressors.
            If P.Item("X").IsInit AndAlso P.Item("X").GetString().ToUpper() = "_ALL_" Then
                ' The X text is cleared and rebuilt from the column names of the table.
                P.Item("X").Texte = ""
                If P.Item("IND").GetString() = "" Then
                    For i = 2 To TabTemp.P
                        If P.Item("Y").GetString().ToUpper() <> TabTemp.NomVar(i) Then P.Item("X").Texte &= TabTemp.NomVar(i) & " "
                    Next i
                    P.Item("IND").Texte = TabTemp.NomVar(1)
                Else
                    For i = 1 To TabTemp.P
                        If P.Item("IND").Texte.ToUpper() <> TabTemp.NomVar(i) And P.Item("Y").GetString().ToUpper() <> TabTemp.NomVar(i) Then P.Item("X").Texte &= TabTemp.NomVar(i) & " "
                    Next i
                End If
            End If
            ' IsVarInTab returns in Str the names from this list that are not columns of the
            ' table; an empty Str means every name was found.
            TabTemp.IsVarInTab(P.Item("IND").GetString() & " " & P.Item("X").GetString() & " " & _
                        P.Item("Y").GetString() & " " & P.Item("MOD").GetString(), Str)
            If Str <> "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Str & " n'appartiennent pas à la table " & P.Item("TABLE").Texte) : Exit Sub
            ' Tables from an earlier run are closed first, so none of this instance's tables still
            ' holds one of the REG_* files deleted just below.
            FermeREG()
            ' ChDir changes the process's current directory. Dir with a pattern returns the first
            ' match, and each later Dir() call returns the next match, until it returns an empty
            ' string.
            ChDir(RepTemp) : Str = Dir("REG_*.*")

            While Str <> vbNullString
                File.Delete(IO.Path.Combine(RepTemp, Str))
                Str = Dir()
            End While

            Dim D As Date = Now
            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc REG, " & D.ToLongDateString() & " " & D.ToLongTimeString())
            RaiseEvent InfoLog("")

            If P.Item("WHERE").IsInit = True Then 'La table de sortie est construite en remplaçant les ?

                ' The same WHERE filter is applied to each extract of the same source table, so
                ' row i of Y, X, the index and the categories still refers to the same record.
                Str = "Tab temp.REG_Y; Ouvre " & P.Item("TABLE").GetString() & "; Keep " & P.Item("Y").GetString()
                Str &= "; Where " & P.Item("WHERE").GetString()
                Str &= "; Fintab ;"

                RaiseEvent Compile(Str, True, True)
                If P.Item("X").IsInit Then
                    Str = "Tab temp.REG_X; Ouvre " & P.Item("TABLE").GetString() & "; Keep " & P.Item("X").GetString()
                    Str &= "; Where " & P.Item("WHERE").GetString()
                    Str &= "; Fintab ;"

                    RaiseEvent Compile(Str, True, True)
                End If
                If P.Item("IND").IsInit Then
                    Str = "Tab temp.REG_Ind; Ouvre " & P.Item("TABLE").GetString() & "; Keep " & P.Item("IND").GetString()
                    Str &= "; Where " & P.Item("WHERE").GetString()
                    Str &= "; Fintab ;"

                    RaiseEvent Compile(Str, True, True)
                End If
                If P.Item("MOD").IsInit Then
                    Str = "Tab temp.REG_Moda; Ouvre " & P.Item("TABLE").GetString() & "; Keep " & P.Item("MOD").GetString()
                    Str &= "; Where " & P.Item("WHERE").GetString()
                    Str &= "; Fintab ;"

                    RaiseEvent Compile(Str, True, True)
                End If
            Else 'La table de sortie est extraite directement depuis la table
                ' Without WHERE the columns are copied as they are, and Y is always copied because
                ' it is required.
                If P.Item("X").GetString() <> "" Then RaiseEvent CopieFicSansDecomp(P.Item("TABLE").GetString(), "temp.REG_X", P.Item("X").GetString())
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").GetString(), "temp.REG_Y", P.Item("Y").GetString())
                If P.Item("IND").GetString() <> "" Then RaiseEvent CopieFicSansDecomp(P.Item("TABLE").GetString(), "temp.REG_Ind", P.Item("IND").GetString())
                If P.Item("MOD").GetString() <> "" Then RaiseEvent CopieFicSansDecomp(P.Item("TABLE").GetString(), "temp.REG_Moda", P.Item("MOD").GetString())
            End If

            RaiseEvent InfoLog("      Résolution de l'équation :")
            RaiseEvent InfoLog("      " & UCase(P.Item("Y").GetString() & " = " & P.Item("X").GetString() & " " & P.Item("MOD").GetString()))

            Try
                ' REGRESS reads the temporary tables built just above, so the extraction has to
                ' finish first.
                Me.REGRESS() 'Regression sur données

                If P.Item("SORTIES").IsInit Then GestionSORTIES(P.Item("SORTIES"))
            Finally
                ' Resets the file names and flags to their defaults so a later run on this instance
                ' does not inherit this run's options, also when the regression fails.
                FermeREG() : Me.Init()
            End Try
            DeltaTemp = Now.Subtract(D)

            RaiseEvent InfoLog("")
            RaiseEvent InfoLog("NOTE:" & vbTab & "Fin de la procédure REG, le traitement a pris : " + Fonctions.FonctionsStat.FormatIntervalTemps(DeltaTemp))
        Else
            ' A missing TABLE option is only logged, not thrown, unlike the other checks.
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure REG")
        End If
    End Sub


    Private Sub GestionSORTIES(ByVal Op As MyOption)
        ' Both output tables use BHat, YHat, Sigma and the other results of the final REG, so
        ' nothing is written when that fit was skipped.
        If Not IsReg Then Exit Sub
        Dim i As Integer
        If Op.Args("RESIDUS").IsInit Then 'Creation de la table des résidus
            Dim cp As MyVariable
            Dim L As Double, Precision As Double, Levier As Double
            Dim Str As String

            If X.N > 0 Then
                TabResReg = RenvoiFichier(Op.Args("RESIDUS").GetString("TEMP.REG_Residus"), ".selrazo", False)
                ResReg.NouveauFichier = FicReg

                Dim VarSorties As New MyVariables
                ' The index column keeps the name and format of the IND variable only when it has
                ' one value per regression row; otherwise an unnamed numeric column numbers the
                ' rows 1, 2, 3 and so on.
                If Indi.N = X.N Then
                    VarSorties.Add(CType(Indi.VariablesAttributs()(0).Clone(), MyVariable))
                Else
                    VarSorties.Add("", MyVariable.TypeDeVariable.Numeric, "0", "")
                End If

                '-------------------------------------------------------
                'Ajoute la variable à expliquer
                '------------------------------------------------------- 
                cp = New MyVariable : cp.SetParams(Y.NomVar(1), "N", "0.00") : VarSorties.Add(cp)

                'Valeur predite et l'intervalle de confiance à 95 %
                cp = New MyVariable : cp.SetParams("PREDIT", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("LIM_INF_95", "N", "0.000") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("LIM_SUP_95", "N", "0.000") : VarSorties.Add(cp)

                'Valeur des residus et leur variance
                cp = New MyVariable : cp.SetParams("RESIDUS", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("VARIANCE", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("STD_DEV", "N", "0.00") : VarSorties.Add(cp)

                'Valeur du coefficient de regression
                cp = New MyVariable : cp.SetParams("R2", "N", "0.000") : VarSorties.Add(cp)

                'Valeur des residus std, res_stud, hdiag, etc..
                cp = New MyVariable : cp.SetParams("STD_RESIDUS", "N", "0.0000") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("RES_STUD", "N", "0.0000") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("HDIAG", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("P_SUR_N", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("COOK", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("COOK_MODIFIE", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("SEUIL_STUD_5", "N", "0.000") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("RES_PREDITS", "N", "0.00") : VarSorties.Add(cp)
                cp = New MyVariable : cp.SetParams("PRESS", "N", "0.00") : VarSorties.Add(cp)

                ' Precision is the two-sided 95% Student quantile with N − P degrees of freedom,
                ' used for the prediction band and written out as SEUIL_STUD_5.
                Precision = CDbl(ProbInv(NomLoiProba.T, 0.975, X.N - X.P, 0, 30))
                For i = 1 To X.N
                    ' l'indice
                    If Indi.N = X.N Then
                        Str = Indi.CellSansClose(i, 1)
                        ' A numeric index column is given a value only for a non-empty cell, while
                        ' a character index takes the cell as it is.
                        If MyVariable.IsTypeNumeric(VarSorties(0).mType) Then
                            If Len(Str) > 0 Then VarSorties(0).Valeur = Str
                        ElseIf VarSorties(0).mType = MyVariable.TypeDeVariable.C Then
                            VarSorties(0).Valeur = Str
                        End If
                    Else
                        VarSorties(0).Valeur = CStr(i)
                    End If

                    'La valeur a expliquer
                    VarSorties(1).Valeur = CStr(CDbl(Y.CellSansClose(i, 1)))

                    Str = CStr(CelluleNum(YHat.CellSansClose(i, 1)))
                    ' La valeur predite et l'intervalle de confiance 95% 
                    VarSorties(2).Valeur = Str.Replace(".", ",")
                    ' The band is the prediction plus or minus Sigma times the quantile, so its
                    ' width is the same on every row. For example, Sigma 0.5 and quantile 2.3 give
                    ' a prediction of 10 a band from 8.85 to 11.15.
                    VarSorties(3).Valeur = CStr(CDbl(Str) - SigReg * Precision)
                    VarSorties(4).Valeur = CStr(CDbl(Str) + SigReg * Precision)

                    'Valeur des residus et
                    L = CelluleNum(ui.CellSansClose(i, 1))
                    ' Levier is the leverage h, the absolute value of the diagonal of the hat
                    ' matrix for this row.
                    Levier = CDbl(CStr(Math.Abs(CDbl(Hii.CellSansClose(i, 1)))))
                    VarSorties(5).Valeur = CStr(L)
                    VarSorties(6).Valeur = CStr(SigReg ^ 2)
                    VarSorties(7).Valeur = CStr(SigReg)
                    VarSorties(8).Valeur = CStr(R2Reg)

                    'Valeur des residus std, res_stud, hdiag, etc..
                    VarSorties(9).Valeur = CStr(SigReg * Math.Sqrt(1 - Levier))
                    VarSorties(10).Valeur = CStr(L / (SigReg * Math.Sqrt(1 - Levier)))
                    VarSorties(11).Valeur = CStr(Levier)
                    VarSorties(12).Valeur = CStr(X.P / X.N)
                    ' Cook's distance is h·r²/(P(1 − h)). With the numbers above and P = 2, it is
                    ' 0.2·5/(2·0.8) = 0.625.
                    VarSorties(13).Valeur = CStr(Levier * (L / (SigReg * Math.Sqrt(1 - Levier))) ^ 2 / (X.P * (1 - Levier)))
                    VarSorties(14).Valeur = CStr(Math.Sqrt((X.N - X.P) * Levier / (X.P * (1 - Levier))) * Math.Abs(L / (SigReg * Math.Sqrt(1 - Levier))))
                    VarSorties(15).Valeur = CStr(Precision)
                    ' L/(1 − h) is the residual the row would have if it were left out of the fit,
                    ' and its square adds to the PRESS statistic; with L = 1 and h = 0.2 they are
                    ' 1.25 and 1.5625.
                    VarSorties(16).Valeur = CStr(L / (1 - Levier))
                    VarSorties(17).Valeur = CStr((L / (1 - Levier)) ^ 2)

                    ResReg.RempliTab(VarSorties, True)
                Next
                ResReg.RempliFin()
            End If
        End If

        ' The estimates table has one row per column of X, constant included, so it shows the
        ' coefficients of the final REG fit.
        If Op.Args("ESTIMES").IsInit AndAlso X.N > 0 Then 'Creation de la table des estimés
            Dim c1 As MyVariable, ST As Double, Cmp As MyVariable
            Dim Std As MyVariable, T As MyVariable, PT As MyVariable

            TabResEst = RenvoiFichier(Op.Args("ESTIMES").GetString("TEMP.REG_Estimes"), ".selrazo", False)
            ResEst.NouveauFichier = FicEst

            Dim VarSorties As New MyVariables
            VarSorties.Add("VARIABLE", MyVariable.TypeDeVariable.C, "", "Régresseurs", 256)

            c1 = New MyVariable : c1.SetParams("ESTIME", "N", "0.00") : VarSorties.Add(c1)
            Cmp = New MyVariable : Cmp.SetParams("VARIANCE", "N", "0.000") : VarSorties.Add(Cmp)
            Std = New MyVariable : Std.SetParams("STD_DEV", "N", "0.000") : VarSorties.Add(Std)
            T = New MyVariable : T.SetParams("ABS_T_H0", "N", "0.00") : VarSorties.Add(T)
            PT = New MyVariable : PT.SetParams("P_ABS_T", "N", "0.00") : VarSorties.Add(PT)

            For i = 1 To X.P
                VarSorties(0).Valeur = X.NomVar(i)
                VarSorties(1).Valeur = CStr(CelluleNum(BHat.CellSansClose(i, 1)))
                ' The variance of an estimate is Sigma² times the matching diagonal entry of the
                ' inverted matrix that REG wrote to Tabinv.
                ST = (SigReg ^ 2) * CDbl(Tabinv.Cell(i, i))
                VarSorties(2).Valeur = CStr(ST) : VarSorties(3).Valeur = CStr(Math.Sqrt(ST))
                ' |t| tests the coefficient against zero. For an estimate of 3 with variance 0.25,
                ' the standard deviation is 0.5 and |t| = 6; the next line turns |t| into a
                ' probability with N − P degrees of freedom.
                VarSorties(4).Valeur = CStr(Math.Abs(CelluleNum(BHat.CellSansClose(i, 1))) / Math.Sqrt(ST))
                VarSorties(5).Valeur = CStr(1 - ProbT(Math.Abs(CelluleNum(BHat.CellSansClose(i, 1))) / Math.Sqrt(ST), X.N - X.P))

                ResEst.RempliTab(VarSorties, True)
            Next
            ResEst.RempliFin()
        End If
    End Sub

    ''' <summary>
    ''' Put_MatDansTable writes a zero as ",", so such a cell of a result table reads back as 0.
    ''' </summary>
    Private Shared Function CelluleNum(ByVal Cellule As String) As Double
        ' The check comes before CDbl, because CDbl would throw on a lone comma.
        If Cellule = "," Then Return 0
        Return CDbl(Cellule)
    End Function

    ''' <summary>
    ''' Every table field is closed, so its file is released before SetProcOptions deletes the REG_*
    ''' temporary files or the next run reopens them.
    ''' </summary>
    Public Sub FermeREG()
        X.CloseTable() : Xc.CloseTable() : XTemp.CloseTable()
        Y.CloseTable() : H.CloseTable() : Hii.CloseTable()
        BHat.CloseTable() : YHat.CloseTable() : Yc.CloseTable()
        ui.CloseTable() : Xt.CloseTable() : Tabinv.CloseTable()
        StepW.CloseTable() : Indi.CloseTable() : Moda.CloseTable()
        ResReg.CloseTable() : ResEst.CloseTable()
    End Sub

    Public Sub REGRESS()
        Y.Fichier = FicY : Moda.Fichier = FicModa : Indi.Fichier = FicIndi
        ' Create_Tableau_X builds temp.REG_X2, so it has to run before X is pointed at that file.
        Create_Tableau_X()

        X.Fichier = RenvoiFichier("temp.REG_X2", ".selrazo", False)
        ' The arrays are sized from the final column count of X, constant and indicators included.
        ReDim R2Tab(0 To X.P) : ReDim SigTab(0 To X.P)
        ReDim IndSel(0 To X.P)

        ' Stepwise passes the shared BHat, YHat, H, ui and Tabinv to each trial fit, so the final
        ' REG has to run after it to leave the full model's results in those fields.
        If IsStep Then Stepwise(X, Y, R2Tab, SigTab, IndSel)

        If IsReg Then REG(Y, X, BHat, YHat, H, ui, Tabinv, R2Reg, SigReg)
    End Sub

    ''' <summary>
    ''' Forward selection keeps column 1 of X in every model and adds, at each step, the remaining
    ''' column that gives the highest R². For four columns, step 1 tries columns 2, 3 and 4, step 2
    ''' the two that are left and step 3 the last one, which makes six fits in all.
    ''' </summary>
    Private Sub Stepwise(ByVal X As MyTable, ByVal Y As MyTable, _
               ByRef R2Tab() As Double, ByRef SigTab() As Double, ByRef IndSel() As Long)

        Dim MatX0 As New ClasseMatrice, MatX As New ClasseMatrice
        Dim MatXtemp As New ClasseMatrice, MatYtemp As New ClasseMatrice
        Dim i As Integer, j As Integer, T As Integer
        Dim R2Cour As Double, SigCour As Double, TabTemp As New MyTable
        Dim Str As String

        Put_TableDansMat(X, MatXtemp) : Put_TableDansMat(Y, MatYtemp)

        ' MatX0 holds the columns chosen so far and starts with column 1 alone.
        MatX0.N = MatXtemp.N : MatX0.P = 1

        For i = 1 To MatXtemp.N
            MatX0.T(i, 1) = MatXtemp.T(i, 1)
        Next

        For i = 1 To MatXtemp.P - 1

            R2Cour = 0
            MatX.N = MatX0.N
            MatX.P = MatX0.P + 1

            ' The first i columns of MatX are copied from MatX0, and slot i + 1 is left for the
            ' candidate.
            For j = 1 To MatXtemp.N
                For T = 1 To i
                    MatX.T(j, T) = MatX0.T(j, T)
                Next
            Next

            For j = 1 To MatXtemp.P - 1
                If i >= 2 Then
                    For T = 1 To i - 1
                        ' Columns already chosen at earlier steps are skipped; candidate j stands
                        ' for column j + 1 of X.
                        If IndSel(T) = j + 1 Then GoTo Suivant
                    Next
                End If

                For T = 1 To MatXtemp.N
                    MatX.T(T, i + 1) = MatXtemp.T(T, j + 1)
                Next

                ' REG reads tables, not matrices, so each trial design is written to a temporary
                ' table first.
                Put_MatDansTable(MatX, TabTemp, "temp.REG_XStepWise", "", "COL", "N")
                REG(Y, TabTemp, BHat, YHat, H, ui, Tabinv, R2Cour, SigCour)

                ' The comparison is strict, so on equal R² the earlier column is kept. R2Tab(i)
                ' starts at 0, so a candidate is recorded only when its R² is above 0.
                If R2Tab(i) < R2Cour Then
                    R2Tab(i) = R2Cour : SigTab(i) = SigCour : IndSel(i) = j + 1
                End If
Suivant:
            Next

            ' The winning column is placed in slot i + 1, and MatX becomes MatX0, because the next
            ' step reads its first i + 1 columns from MatX0.
            For T = 1 To MatXtemp.N
                MatX.T(T, i + 1) = MatXtemp.T(T, CInt(IndSel(i)))
            Next
            permute(MatX, MatX0)
        Next

        'Visu des resultats
        Dim tbl As New MyVariables : tbl.Add("LISTEVAR", MyVariable.TypeDeVariable.C, "", "Liste des régresseurs", 512)
        tbl.Add("R2", MyVariable.TypeDeVariable.Numeric, "0.000", "") : tbl.Add("SIGMA", MyVariable.TypeDeVariable.Numeric, "0.000", "")

        ' Model i lists the names of the i columns chosen in order; column 1, which every model
        ' contains, is not named. Mid removes the trailing " + ".
        For i = 1 To X.P - 1
            Str = ""
            For T = 1 To i
                Str = Str & X.NomVar(CInt(IndSel(T))) & " + "
            Next
            tbl(0).Valeur = Mid(Str, 1, Len(Str) - 3)
            tbl(1).Valeur = CStr(R2Tab(i)) : tbl(2).Valeur = CStr(SigTab(i))

            RaiseEvent InfoLog("Modéle " & i.ToString() & vbTab & " = " & Mid(Str, 1, Len(Str) - 3))
            RaiseEvent InfoLog("R2" & vbTab & " = " & CStr(R2Tab(i)))
            RaiseEvent InfoLog("Sigma" & vbTab & " = " & CStr(SigTab(i)))
            RaiseEvent InfoLog("")

            StepW.RempliTab(tbl, True)
        Next
        StepW.RempliFin()
    End Sub


    Private Sub REG(ByVal Y As MyTable, ByVal X As MyTable, ByRef BHat As MyTable, _
                    ByRef YHat As MyTable, ByRef H As MyTable, _
                    ByRef ui As MyTable, ByRef Tabinv As MyTable, _
                    ByRef R2 As Double, ByRef Sigma As Double)
        Dim i As Integer, MatX0 As New ClasseMatrice, MatXt As New ClasseMatrice
        Dim MatInv As New ClasseMatrice
        Dim XtY As New ClasseMatrice
        Dim Var As Double, Somm As Double, R As Double

        ' The steps that follow reuse MatXt, MatInv and XtY as scratch buffers, so a buffer's name
        ' does not tell what it holds at a given line.
        Put_TableDansMat(X, MatX0)
        covar_Tab_Non_Centrée(MatX0, MatXt)
        ' cXTab receives the row count and MatXt and puts its result in MatInv. Inv_Tab inverts
        ' that into MatXt, and this inverse is what Tabinv stores.
        cXTab(CDbl(Format(X.N, "")), MatXt, MatInv) 'On verifie s'il faut ou non multiplier
        Inv_Tab(MatInv, MatXt, False)
        Put_MatDansTable(MatXt, Tabinv, "temp.REG_Inv", "", "COL", "N")
        Transpo_Tab(MatX0, MatInv)
        ' XtY now holds the inverse times the transpose of X; multiplying it by Y gives the
        ' coefficients, and multiplying X by it gives the hat matrix H.
        Prod_Tab(MatXt, MatInv, XtY)
        Put_TableDansMat(Y, MatXt)
        Prod_Tab(XtY, MatXt, MatInv)
        Put_MatDansTable(MatInv, BHat, "temp.REG_BHat", "", "COL", "N")
        Prod_Tab(MatX0, XtY, MatXt)
        Put_MatDansTable(MatXt, H, "temp.REG_H", "", "COL", "N")

        ' XtY is resized to one column to hold the diagonal of H, one leverage per row.
        XtY.N = MatXt.N : XtY.P = 1
        For i = 1 To MatXt.N
            XtY.T(i, 1) = MatXt.T(i, i)
        Next
        Put_MatDansTable(XtY, Hii, "temp.REG_Hii", "", "COL", "N")

        ' MatInv still holds the coefficients, so X times MatInv gives the fitted values.
        Prod_Tab(MatX0, MatInv, XtY)
        Put_MatDansTable(XtY, YHat, "temp.REG_YHat", "", "COL", "N")

        ' MatXt holds Y again and MatInv the residuals Y − YHat.
        Put_TableDansMat(Y, MatXt) : Dif_Tab(MatXt, XtY, MatInv)
        Put_MatDansTable(MatInv, ui, "temp.REG_Ui", "", "COL", "N")

        ' Sigma² is Var divided by the N − P residual degrees of freedom. For example, N = 10, P =
        ' 3 and Var = 14 give 2, so Sigma ≈ 1.414.
        Var = Var_Vec(MatInv) * X.N : R = Var / (X.N - X.P)
        Sigma = Math.Sqrt(R) : Somm = Moy_Vec(MatXt)

        XtY.N = MatXt.N : XtY.P = 1
        ' Y is centred on its mean, so Somm is scaled the same way as Var and the N factor cancels
        ' in R².
        For i = 1 To X.N : XtY.T(i, 1) = MatXt.T(i, 1) - Somm : Next

        ' R² is 1 minus the ratio of residual variance to centred Y variance. A residual variance
        ' of 2 against 8 gives 0.75.
        Somm = Var_Vec(XtY) * X.N : R2 = 1 - Var / Somm

        MatX0.EcraseMat() : MatXt.EcraseMat() : MatInv.EcraseMat() : XtY.EcraseMat()

    End Sub

    Private Sub Create_Tableau_X()
        Dim FirstX As Boolean, K As Integer, j As Integer, Val0 As String, i As Integer
        Dim Str As String, DegEx As Boolean = False
        Dim JModa() As String, ValModa As String, Cste As String

        Str = "Tab temp.REG_X2 ;" : FirstX = True
        ' For each category column, the script adds one 0/1 indicator per distinct value, in the
        ' order the values first appear.
        If ModaP Then
            If IsX Then Str &= "FullMerge temp.REG_X temp.REG_Moda ; " Else Str &= "Ouvre temp.REG_Moda ; "
            'Ajouter a Str la table des modalités ainsi que les variables a expliquer
            'Et celles qu'on supprimera
            For K = 1 To Moda.P
                ' JModa collects the values already seen for this column from index 1, and the
                ' value in row 1 is always the first.
                ReDim JModa(0 To 1) : JModa(1) = Moda.Cell(1, K)
                If MyVariable.IsTypeNumeric(Moda.mVariables(K - 1).mType) Then
                    Str = Str & NomIndicatrice(Moda.NomVar(K), JModa(1)) & " = (" & JModa(1).Replace(",", ".") & "=" & Moda.NomVar(K) & ") ; "
                    ' The first value's indicator is queued for dropping and becomes the reference
                    ' category, except for the first column when there is no constant. Otherwise
                    ' the indicators of one column would add up to the constant column and the
                    ' inverted matrix would not exist.
                    If IsCste Or K > 1 Then Cste = Cste & " " & NomIndicatrice(Moda.NomVar(K), JModa(1))
                Else
                    ' A character value is quoted in the script with its apostrophes escaped,
                    ' while a numeric value has its decimal comma written as a point.
                    Str = Str & NomIndicatrice(Moda.NomVar(K), JModa(1)) & " = ('" & JModa(1).Replace("'", "\'") & "' = " & Moda.NomVar(K) & ") ; "
                    If IsCste Or K > 1 Then Cste = Cste & " " & NomIndicatrice(Moda.NomVar(K), JModa(1))
                End If
                For j = 2 To Moda.N
                    ValModa = Moda.Cell(j, K) : FirstX = True
                    For i = 1 To UBound(JModa)
                        ' A value already in JModa gets no second indicator. For example, REGION
                        ' values N, S, N and E give the indicators REGIONN, REGIONS and REGIONE.
                        If ValModa = JModa(i) Then FirstX = False : Exit For
                    Next
                    If FirstX Then
                        ReDim Preserve JModa(0 To UBound(JModa) + 1)
                        JModa(UBound(JModa)) = ValModa
                        If MyVariable.IsTypeNumeric(Moda.mVariables(K - 1).mType) Then
                            Str = Str & NomIndicatrice(Moda.NomVar(K), ValModa) & " = (" & ValModa.Replace(",", ".") & " = " & Moda.NomVar(K) & ") ; "
                        Else
                            Str = Str & NomIndicatrice(Moda.NomVar(K), ValModa) & " = ('" & ValModa.Replace("'", "\'") & "' = " & Moda.NomVar(K) & ") ; "
                        End If
                    End If
                Next
            Next
            ' The reference indicators, _IN1, _IN2 and the original category columns are dropped,
            ' so only indicators and plain regressors remain.
            Str = Str & " Drop _IN1 _IN2 " & Cste 'On supprime le flag
            For K = 1 To Moda.P
                Str = Str & " " & Moda.NomVar(K)
            Next
            Str = Str & " ; "

        ElseIf IsX Then
            Str &= " Ouvre temp.REG_X ;"
        End If
        ' With a constant, the column _CSTE_ filled with 1 is added to the design table.
        If IsCste Then Str &= " _CSTE_ = 1 ; Fintab ;" Else Str &= " Fintab ;"

        RaiseEvent Compile(Str, True, True)
    End Sub

    ''' <summary>
    ''' The indicator column of a category value: the variable's name followed by the value, whose
    ''' characters that a name can't hold (a space, an apostrophe, a decimal separator) become "_".
    ''' </summary>
    Friend Shared Function NomIndicatrice(ByVal NomVar As String, ByVal Valeur As String) As String
        ' For example, the variable AGE with the value 1,5 gives AGE1_5, and TYPE with "a b" gives
        ' TYPEa_b.
        Return NomVar & System.Text.RegularExpressions.Regex.Replace(Valeur, "[^A-Za-z0-9_]", "_")
    End Function
End Class
