''' <summary>
''' Fits an ordinary least-squares regression of a Y table on a regressor table, optionally runs
''' forward stepwise selection, and writes per-observation and per-coefficient diagnostics. Callers
''' set file paths and flags through the write-only properties, then call REGRESS. REGRESS builds
''' the regressor table by raising Compile with a script, then runs Stepwise and/or REG, and calls
''' ResultatsRegression when IsResultats is set. REG writes into the shared MyTable fields on every
''' call, so the last REG call decides what BHat, YHat, H, Hii, ui and Tabinv hold. REGRESS always
''' ends by closing every table and calling Init, so paths and flags revert to defaults and must be
''' set again before the next run.
''' </summary>
Public Class ClasseREG_old
    Private X As New Selrazo.Data.MyTable
    Private Xc As New Selrazo.Data.MyTable
    Private XTemp As New Selrazo.Data.MyTable
    Private Y As New Selrazo.Data.MyTable
    Private Moda As New Selrazo.Data.MyTable
    Private H As New Selrazo.Data.MyTable
    Private Hii As New Selrazo.Data.MyTable
    Private BHat As New Selrazo.Data.MyTable
    Private YHat As New Selrazo.Data.MyTable
    Private Yc As New Selrazo.Data.MyTable
    Private ui As New Selrazo.Data.MyTable
    Private Xt As New Selrazo.Data.MyTable
    Private Tabinv As New Selrazo.Data.MyTable
    Private StepW As New Selrazo.Data.MyTable
    Private Indi As New Selrazo.Data.MyTable
    Private ResReg As New Selrazo.Data.MyTable
    Private ResEst As New Selrazo.Data.MyTable

    Private Vars() As String
    Private NbClasses As Integer
    Private SigTab() As Double
    Private R2Tab() As Double
    Private IndSel() As Long
    Private R2Reg As Double
    Private SigReg As Double
    Private FicX As String
    Private FicY As String
    Private FicIndi As String
    Private FicModa As String
    Private FicReg As String
    Private FicEst As String
    Private FicStep As String
    Private IsCste As Boolean
    Private IsStep As Boolean
    Private IsReg As Boolean
    Private ModaP As Boolean
    Private IsX As Boolean
    Public IsResultats As Boolean = False
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)
    Public Sub New()
        Init()
    End Sub
    Public Sub Init()
        FicX = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_X", ".selrazo", False)
        FicY = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_Y", ".selrazo", False)
        FicModa = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_Moda", ".selrazo", False)
        FicIndi = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)
        FicReg = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_ResReg", ".selrazo", False)
        FicEst = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_ResEstime", ".selrazo", False)
        FicStep = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.REG_StepWise", ".selrazo", False)
        ' The defaults assume no X table and no categorical table, with the constant, the full
        ' regression and stepwise all switched on.
        IsX = False
        ModaP = False
        IsCste = True
        IsReg = True
        IsStep = True
    End Sub
    Public WriteOnly Property TabX() As String
        Set(ByVal value As String)
            FicX = value
            ' IsX makes Create_Tableau_X start its script from the X table; without it, only the
            ' categorical table and the constant can feed temp.REG_X2.
            IsX = True
        End Set
    End Property
    Public WriteOnly Property TabY() As String
        Set(ByVal value As String)
            FicY = value
        End Set
    End Property
    Public WriteOnly Property TabInd() As String
        Set(ByVal value As String)
            FicIndi = value
        End Set
    End Property
    Public WriteOnly Property TabMod() As String
        Set(ByVal value As String)
            FicModa = value
            ' ModaP makes Create_Tableau_X expand each column of this table into indicator
            ' variables.
            ModaP = True
        End Set
    End Property
    Public WriteOnly Property TabResReg() As String
        Set(ByVal value As String)
            FicReg = value
        End Set
    End Property
    Public WriteOnly Property TabResEst() As String
        Set(ByVal value As String)
            FicEst = value
        End Set
    End Property
    Public WriteOnly Property TabStep() As String
        Set(ByVal value As String)
            FicStep = value
        End Set
    End Property
    Public WriteOnly Property Constante() As Boolean
        Set(ByVal value As Boolean)
            IsCste = value
        End Set
    End Property
    Public WriteOnly Property IsRegression() As Boolean
        Set(ByVal value As Boolean)
            IsReg = value
        End Set
    End Property
    Public WriteOnly Property IsStepWise() As Boolean
        Set(ByVal value As Boolean)
            IsStep = value
        End Set
    End Property
    Public WriteOnly Property Variables() As String
        Set(ByVal value As String)
            ' Words are upper-cased and stored from index 1, leaving Vars(0) empty: "age poids"
            ' gives {"", "AGE", "POIDS"}. A double space yields an empty entry.
            Dim chaine() As String = Split(UCase(value), " ")
            Dim J As Integer
            ReDim Vars(UBound(chaine) + 1)
            For J = 0 To UBound(chaine)
                Vars(J + 1) = chaine(J)
            Next J
        End Set
    End Property

    Public Sub FermeREG()
        X.CloseTable()
        Xc.CloseTable()
        XTemp.CloseTable()
        Y.CloseTable()
        H.CloseTable()
        Hii.CloseTable()
        BHat.CloseTable()
        YHat.CloseTable()
        Yc.CloseTable()
        ui.CloseTable()
        Xt.CloseTable()
        Tabinv.CloseTable()
        StepW.CloseTable()
        Indi.CloseTable()
        Moda.CloseTable()
        ResReg.CloseTable()
        ResEst.CloseTable()
    End Sub

    Public Sub REGRESS()
        ' Moda must be bound before Create_Tableau_X runs, because that method reads Moda's size
        ' and cells while writing its script.
        Y.Fichier = FicY
        Moda.Fichier = FicModa
        Indi.Fichier = FicIndi
        ResReg.NouveauFichier = FicReg
        ResEst.NouveauFichier = FicEst
        StepW.NouveauFichier = FicStep
        Try
        Create_Tableau_X()
        ' X is bound to temp.REG_X2 only after the Compile handler has run the script. The three
        ' arrays are sized from X's column count P, and Stepwise uses indices 1 to P-1.
        X.Fichier = Selrazo.Config.Fonctions.RenvoiFichier("temp.REG_X2", ".selrazo", False)
        ReDim R2Tab(X.P)
        ReDim SigTab(X.P)
        ReDim IndSel(X.P)
        If IsStep Then Stepwise(X, Y, R2Tab, SigTab, IndSel)
        If IsReg Then
            ' When stepwise also ran, this full-model call replaces what the last stepwise trial
            ' left in the shared tables, and ResultatsRegression reads those replaced tables.
            REG(Y, X, BHat, YHat, H, ui, Tabinv, R2Reg, SigReg)
            If IsResultats Then ResultatsRegression()
        End If
        Finally
            ' This runs even when a step throws, so every call ends with the tables closed and the
            ' settings reset.
            FermeREG()
            Init()
        End Try
    End Sub
    ''' <summary>
    ''' Performs forward selection. Column 1 of X is kept in every model, and each step J adds the
    ''' remaining column that gives the highest R2. The step's R2, its sigma and the chosen column
    ''' number are recorded in R2Tab(J), SigTab(J) and IndSel(J).
    ''' </summary>
    Private Sub Stepwise(ByVal X As Selrazo.Data.MyTable, ByVal Y As Selrazo.Data.MyTable, ByRef R2Tab() As Double, ByRef SigTab() As Double, ByRef IndSel() As Long)
        Dim X1 As New Selrazo.Matrice.ClasseMatrice
        Dim X2 As New Selrazo.Matrice.ClasseMatrice
        Dim X3 As New Selrazo.Matrice.ClasseMatrice
        Dim Z1 As New Selrazo.Matrice.ClasseMatrice
        Dim Z2 As New Selrazo.Data.MyTable
        Dim I, J, K As Integer
        Dim Liste As String
        Dim R2, Sigma As Double
        Dim L As Selrazo.Parseur.MyVariables
        Selrazo.Data.Fonctions.Put_TableDansMat(X, X2)
        Selrazo.Data.Fonctions.Put_TableDansMat(Y, X3)
        ' X1 starts with column 1 of X only, which is never offered as a candidate.
        X1.N = X2.N
        X1.P = 1
        For I = 1 To X2.N
            X1.T(I, 1) = X2.T(I, 1)
        Next I
        For J = 1 To X2.P - 1
            R2 = 0
            ' Z1 holds the J columns kept so far plus one slot, J+1, for the column under trial.
            Z1.N = X1.N
            Z1.P = X1.P + 1
            For I = 1 To X2.N
                For K = 1 To J
                    Z1.T(I, K) = X1.T(I, K)
                Next K
            Next I
            For K = 1 To X2.P - 1
                ' Columns chosen at earlier steps are skipped. IndSel stores column numbers K+1,
                ' not K.
                If J >= 2 Then
                    For I = 1 To J - 1
                        If IndSel(I) = K + 1 Then GoTo 1
                    Next I
                End If
                For I = 1 To X2.N
                    Z1.T(I, J + 1) = X2.T(I, K + 1)
                Next I
                Selrazo.Data.Fonctions.Put_MatDansTable(Z1, Z2, "temp.REG_XStepWise", "", "COL", "N")
                ' Each trial reuses REG and overwrites the shared result tables; only R2 and Sigma
                ' are compared.
                REG(Y, Z2, BHat, YHat, H, ui, Tabinv, R2, Sigma)
                ' The comparison is strict, so a tie keeps the earlier column. R2Tab(J) starts at
                ' zero from the ReDim in REGRESS.
                If R2Tab(J) < R2 Then
                    R2Tab(J) = R2
                    SigTab(J) = Sigma
                    IndSel(J) = K + 1
                End If
1:
            Next K
            ' The winning column is written into slot J+1. The next step copies J+1 columns from
            ' X1, so permute is relied on to hand Z1's contents over to X1.
            For I = 1 To X2.N
                Z1.T(I, J + 1) = X2.T(I, IndSel(J))
            Next I
            Selrazo.Matrice.Fonctions.permute(Z1, X1)
        Next J
        L = New Selrazo.Parseur.MyVariables
        L.Add("LISTEVAR", Selrazo.Parseur.MyVariable.TypeDeVariable.Chaine, "", "Liste des régresseurs", 512)
        L.Add("R2", Selrazo.Parseur.MyVariable.TypeDeVariable.Numerique, "0.000", "")
        L.Add("SIGMA", Selrazo.Parseur.MyVariable.TypeDeVariable.Numerique, "0.000", "")
        ' One row is written per step. For example, with columns C1..C4 and picks 3, 2, 4, the
        ' rows list "C3", then "C3 + C2", then "C3 + C2 + C4".
        For I = 1 To X.P - 1
            Liste = ""
            For J = 1 To I
                Liste = Liste & X.NomVar(IndSel(J)) & " + "
            Next J
            ' Mid drops the trailing " + " left by the loop.
            L(0).Valeur = Mid(Liste, 1, Len(Liste) - 3)
            L(1).Valeur = R2Tab(I)
            L(2).Valeur = SigTab(I)
            StepW.RempliTab(L, True)
        Next I
        StepW.RempliFin()
    End Sub
    ''' <summary>
    ''' Computes the OLS fit b = (X'X)^-1 X'Y. It also produces the hat matrix H = X(X'X)^-1X', its
    ''' diagonal, the fitted values, the residuals, sigma = sqrt(SSR/(N-P)) and R2 = 1 - SSR/SST.
    ''' The matrices go into the tables passed in and into Hii.
    ''' </summary>
    Private Sub REG(ByVal Y As Selrazo.Data.MyTable, ByVal X As Selrazo.Data.MyTable, ByRef BHat As Selrazo.Data.MyTable, ByRef YHat As Selrazo.Data.MyTable, ByRef H As Selrazo.Data.MyTable, ByRef ui As Selrazo.Data.MyTable, ByRef Tabinv As Selrazo.Data.MyTable, ByRef R2 As Double, ByRef Sigma As Double)
        Dim I As Integer
        Dim V As New Selrazo.Matrice.ClasseMatrice
        Dim V1 As New Selrazo.Matrice.ClasseMatrice
        Dim V2 As New Selrazo.Matrice.ClasseMatrice
        Dim V3 As New Selrazo.Matrice.ClasseMatrice
        Dim M As Double
        Dim varyi, vary, carre As Double
        Selrazo.Data.Fonctions.Put_TableDansMat(X, V)
        ' X'X is formed as the uncentered covariance scaled back by N, then inverted. Tabinv keeps
        ' the inverse, which ResultatsRegression uses for the coefficient variances.
        Selrazo.Matrice.Fonctions.covar_Tab_Non_Centrée(V, V1)
        Selrazo.Matrice.Fonctions.cXTab(Format(X.N, ""), V1, V2)
        Selrazo.Matrice.Fonctions.Inv_Tab(V2, V1, False)
        Selrazo.Data.Fonctions.Put_MatDansTable(V1, Tabinv, "temp.REG_Inv", "", "COL", "N")
        Selrazo.Matrice.Fonctions.Transpo_Tab(V, V2)
        ' V3 = (X'X)^-1 X' is computed once and serves both the coefficients (times Y) and the hat
        ' matrix (X times V3).
        Selrazo.Matrice.Fonctions.Prod_Tab(V1, V2, V3)
        Selrazo.Data.Fonctions.Put_TableDansMat(Y, V1)
        Selrazo.Matrice.Fonctions.Prod_Tab(V3, V1, V2)
        Selrazo.Data.Fonctions.Put_MatDansTable(V2, BHat, "temp.REG_BHat", "", "COL", "N")
        ' H is N by N, so its size grows with the square of the number of rows.
        Selrazo.Matrice.Fonctions.Prod_Tab(V, V3, V1)
        Selrazo.Data.Fonctions.Put_MatDansTable(V1, H, "temp.REG_H", "", "COL", "N")
        V3.N = V1.N
        V3.P = 1
        ' The diagonal of H gives the leverage of each observation, which is stored in Hii.
        For I = 1 To V1.N
            V3.T(I, 1) = V1.T(I, I)
        Next I
        Selrazo.Data.Fonctions.Put_MatDansTable(V3, Hii, "temp.REG_Hii", "", "COL", "N")
        Selrazo.Matrice.Fonctions.Prod_Tab(V, V2, V3)
        Selrazo.Data.Fonctions.Put_MatDansTable(V3, YHat, "temp.REG_YHat", "", "COL", "N")
        Selrazo.Data.Fonctions.Put_TableDansMat(Y, V1)
        Selrazo.Matrice.Fonctions.Dif_Tab(V1, V3, V2)
        Selrazo.Data.Fonctions.Put_MatDansTable(V2, ui, "temp.REG_Ui", "", "COL", "N")
        ' Var_Vec times N is used as a sum of squares. For example, with N=10, P=3 and a residual
        ' sum of 14: M = 14/7 = 2 and Sigma ≈ 1.414. When N equals P the divisor is zero.
        varyi = Selrazo.Matrice.Fonctions.Var_Vec(V2) * X.N
        M = varyi / (X.N - X.P)
        Sigma = Math.Sqrt(M)
        vary = Selrazo.Matrice.Fonctions.Moy_Vec(V1)
        V3.N = V1.N
        V3.P = 1
        For I = 1 To X.N
            V3.T(I, 1) = V1.T(I, 1) - vary
        Next I
        carre = Selrazo.Matrice.Fonctions.Var_Vec(V3) * X.N
        ' With a total sum of squares of 56 and a residual sum of 14, R2 = 1 - 14/56 = 0.75. The N
        ' factors cancel in this ratio.
        R2 = 1 - (varyi / carre)
        V.EcraseMat()
        V1.EcraseMat()
        V2.EcraseMat()
        V3.EcraseMat()
    End Sub

    ''' <summary>
    ''' Builds a script for the Compile event that creates temp.REG_X2. The script opens or merges
    ''' the source tables, adds one 0/1 indicator per distinct value of each categorical column,
    ''' drops the reference indicators and the original categorical columns, and optionally adds a
    ''' constant _CSTE_ = 1.
    ''' </summary>
    Private Sub Create_Tableau_X()
        Dim I, J, K As Integer
        Dim Nouvelle As Boolean
        Dim temp() As String
        Dim val As String
        Dim cste As String
        Dim exec As String = "Tab temp.REG_X2 ;"
        ' When both X and categorical tables are given they are merged with FullMerge; otherwise
        ' only the categorical table is opened.
        If ModaP Then
            If IsX = True Then
                exec = exec & "FullMerge temp.REG_X temp.REG_Moda ; "
            Else
                exec = exec & "Ouvre temp.REG_Moda ; "
            End If
            ' The first row seeds the list of distinct values for column J. Later rows add values
            ' in order of first appearance.
            For J = 1 To Moda.P
                ReDim temp(1)
                temp(1) = Moda.Cell(1, J)
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(Moda.mVariables(J - 1).mType) Then
                    exec = exec & ClasseREG.NomIndicatrice(Moda.NomVar(J), temp(1)) & " = (" & temp(1).Replace(",", ".") & "=" & Moda.NomVar(J) & ") ; "
                    ' The first value's indicator joins the drop list, making it the reference
                    ' category. Without a constant, column 1 keeps all its indicators while the
                    ' other columns still drop their first one.
                    If IsCste Or J > 1 Then cste = cste & " " & ClasseREG.NomIndicatrice(Moda.NomVar(J), temp(1))
                Else
                    ' String values are quoted with single quotes and any embedded quote is
                    ' escaped with a backslash. Numeric values get a dot as the decimal separator.
                    exec = exec & ClasseREG.NomIndicatrice(Moda.NomVar(J), temp(1)) & " = ('" & temp(1).Replace("'", "\'") & "' = " & Moda.NomVar(J) & ") ; "
                    If IsCste Or J > 1 Then cste = cste & " " & ClasseREG.NomIndicatrice(Moda.NomVar(J), temp(1))
                End If
                For I = 2 To Moda.N
                    val = Moda.Cell(I, J)
                    Nouvelle = True
                    ' This is a linear search over the values seen so far. temp(0) is never filled
                    ' or compared. A repeated value creates no second indicator.
                    For K = 1 To UBound(temp)
                        If val = temp(K) Then
                            Nouvelle = False
                            Exit For
                        End If
                    Next K
                    If Nouvelle Then
                        ReDim Preserve temp(UBound(temp) + 1)
                        temp(UBound(temp)) = val
                        If Selrazo.Parseur.MyVariable.IsTypeNumeric(Moda.mVariables(J - 1).mType) Then
                            exec = exec & ClasseREG.NomIndicatrice(Moda.NomVar(J), val) & " = (" & val.Replace(",", ".") & " = " & Moda.NomVar(J) & ") ; "
                        Else
                            exec = exec & ClasseREG.NomIndicatrice(Moda.NomVar(J), val) & " = ('" & val.Replace("'", "\'") & "' = " & Moda.NomVar(J) & ") ; "
                        End If
                    End If
                Next I
            Next J
            ' The drop list removes _IN1, _IN2, the reference indicators and the original
            ' categorical columns, leaving only the indicator columns from the categorical table.
            exec = exec & " Drop _IN1 _IN2 " & cste
            For J = 1 To Moda.P
                exec = exec & " " & Moda.NomVar(J)
            Next J
            exec = exec & " ; "
        Else
            If IsX = True Then exec = exec & " Ouvre temp.REG_X ;"
        End If
        If IsCste Then
            exec = exec & " _CSTE_ = 1 ; Fintab ;"
        Else
            exec = exec & " Fintab ;"
        End If
        ' Silent and Forced are both passed as True, and X is bound to the result only after this
        ' returns.
        RaiseEvent Compile(exec, True, True)
    End Sub
    Private Sub ResultatsRegression()
        Dim I As Integer
        Dim hDiag, Var, Residu As Double
        Dim Val As String
        Dim L As New Selrazo.Parseur.MyVariables
        ' The identifier column copies Indi's first variable only when Indi has as many rows as X;
        ' otherwise it is numeric and receives the row number.
        If Indi.N = X.N Then
            L.Add(CType(Indi.VariablesAttributs()(0).Clone, Selrazo.Parseur.MyVariable))
        Else
            L.Add("", Selrazo.Parseur.MyVariable.TypeDeVariable.Numerique, "0", "")
        End If
        Dim YEstime As New Selrazo.Parseur.MyVariable
        YEstime.SetParams(Y.NomVar(1), "N", "0.00")
        L.Add(YEstime)

        Dim PRESUP95 As New Selrazo.Parseur.MyVariable
        PRESUP95.SetParams("PREDIT", "N", "0.00")
        L.Add(PRESUP95)

        Dim PRESDOWN95 As New Selrazo.Parseur.MyVariable
        PRESDOWN95.SetParams("LIM_INF_95", "N", "0.000")
        L.Add(PRESDOWN95)

        Dim PRES95 As New Selrazo.Parseur.MyVariable
        PRES95.SetParams("LIM_SUP_95", "N", "0.000")
        L.Add(PRES95)

        Dim Residus As New Selrazo.Parseur.MyVariable
        Residus.SetParams("RESIDUS", "N", "0.00")
        L.Add(Residus)

        Dim VarResidus As New Selrazo.Parseur.MyVariable
        VarResidus.SetParams("VARIANCE", "N", "0.00")
        L.Add(VarResidus)

        Dim SigmaEstime As New Selrazo.Parseur.MyVariable
        SigmaEstime.SetParams("STD_DEV", "N", "0.00")
        L.Add(SigmaEstime)

        Dim coefdecorr As New Selrazo.Parseur.MyVariable
        coefdecorr.SetParams("R2", "N", "0.000")
        L.Add(coefdecorr)

        Dim V3 As New Selrazo.Parseur.MyVariable
        V3.SetParams("STD_RESIDUS", "N", "0.0000")
        L.Add(V3)

        Dim RStudent As New Selrazo.Parseur.MyVariable
        RStudent.SetParams("RES_STUD", "N", "0.0000")
        L.Add(RStudent)

        Dim Vhii As New Selrazo.Parseur.MyVariable
        Vhii.SetParams("HDIAG", "N", "0.00")
        L.Add(Vhii)

        Dim Prel_s_N As New Selrazo.Parseur.MyVariable
        Prel_s_N.SetParams("P_SUR_N", "N", "0.00")
        L.Add(Prel_s_N)

        Dim DCook As New Selrazo.Parseur.MyVariable
        DCook.SetParams("COOK", "N", "0.00")
        L.Add(DCook)

        Dim DMCook As New Selrazo.Parseur.MyVariable
        DMCook.SetParams("COOK_MODIFIE", "N", "0.00")
        L.Add(DMCook)

        Dim StudentSeuilRes As New Selrazo.Parseur.MyVariable
        StudentSeuilRes.SetParams("SEUIL_STUD_5", "N", "0.000")
        L.Add(StudentSeuilRes)

        Dim Res_pred_LINTHOMP As New Selrazo.Parseur.MyVariable
        Res_pred_LINTHOMP.SetParams("RES_PREDITS", "N", "0.00")
        L.Add(Res_pred_LINTHOMP)

        Dim PRESShasp As New Selrazo.Parseur.MyVariable
        PRESShasp.SetParams("PRESS", "N", "0.00")
        L.Add(PRESShasp)

        ' The Student t quantile at 0.975 with N-P degrees of freedom sets the 95% bounds, and it
        ' is repeated in every row as SEUIL_STUD_5.
        Dim Student As Double = CDbl(Selrazo.Parseur.Fonctions.ProbInv(Selrazo.Parseur.Fonctions.NomLoiProba.Temp_Student, 0.975, X.N - X.P, 0, 30))
        For I = 1 To X.N
            If Indi.N = X.N Then
                Val = Indi.CellSansClose(I, 1)
                If L(0).mType = Selrazo.Parseur.MyVariable.TypeDeVariable.Numerique Then
                    ' For a numeric identifier, an empty cell leaves the previous row's value in
                    ' place.
                    If Len(Val) > 0 Then L(0).Valeur = Val
                ElseIf L(0).mType = Selrazo.Parseur.MyVariable.TypeDeVariable.Chaine Then
                    L(0).Valeur = Val
                End If
            Else
                L(0).Valeur = I
            End If
            L(1).Valeur = CDbl(Y.CellSansClose(I, 1))
            Val = YHat.CellSansClose(I, 1)
            ' PREDIT receives the text with dots turned into commas, while the bounds below parse
            ' the same text with CDbl.
            L(2).Valeur = Val.Replace(".", ",")
            L(3).Valeur = CDbl(Val) - SigReg * Student
            L(4).Valeur = CDbl(Val) + SigReg * Student
            Residu = CDbl(ui.CellSansClose(I, 1))
            ' The absolute value of the leverage is used. A leverage of exactly 1 makes the
            ' divisions below by (1 - hDiag) divide by zero.
            hDiag = CDbl(CStr(Math.Abs(CDbl(Hii.CellSansClose(I, 1)))))
            L(5).Valeur = Residu
            L(6).Valeur = (SigReg ^ 2)
            L(7).Valeur = SigReg
            L(8).Valeur = R2Reg
            L(9).Valeur = SigReg * (Math.Sqrt(1 - hDiag))
            ' This is the standardized residual r = e / (sigma·sqrt(1-h)). For example, e=2,
            ' sigma=1, h=0.2 gives r = 2/0.894 ≈ 2.236.
            L(10).Valeur = Residu / (SigReg * (Math.Sqrt(1 - hDiag)))
            L(11).Valeur = hDiag
            L(12).Valeur = X.P / X.N
            ' Cook's distance is h·r²/(P(1-h)). With the values above and P=2: 0.2·5/(2·0.8) =
            ' 0.625.
            L(13).Valeur = (hDiag * ((Residu / (SigReg * (Math.Sqrt(1 - hDiag)))) ^ 2)) / (X.P * (1 - hDiag))
            ' The modified Cook value is sqrt((N-P)h/(P(1-h)))·|r|. With N=10 and P=2:
            ' sqrt(1.6/1.6)·2.236 ≈ 2.236.
            L(14).Valeur = (Math.Sqrt(((X.N - X.P) * hDiag) / (X.P * (1 - hDiag)))) * Math.Abs(Residu / (SigReg * (Math.Sqrt(1 - hDiag))))
            L(15).Valeur = Student
            ' The predicted residual is e/(1-h): 2/0.8 = 2.5. Its square, 6.25, is the
            ' observation's PRESS term.
            L(16).Valeur = (Residu / (1 - hDiag))
            L(17).Valeur = ((Residu / (1 - hDiag)) ^ 2)
            ResReg.RempliTab(L, True)
        Next I
        ResReg.RempliFin()
        ' The same variable objects are renamed with SetParams and reused as the coefficient
        ' table's columns.
        L = New Selrazo.Parseur.MyVariables
        L.Add("VARIABLE", Selrazo.Parseur.MyVariable.TypeDeVariable.Chaine, "", "Régresseurs", 256)
        YEstime.SetParams("ESTIME", "N", "0.00")
        L.Add(YEstime)
        PRESUP95.SetParams("VARIANCE", "N", "0.000")
        L.Add(PRESUP95)
        PRESDOWN95.SetParams("STD_DEV", "N", "0.000")
        L.Add(PRESDOWN95)
        PRES95.SetParams("ABS_T_H0", "N", "0.00")
        L.Add(PRES95)
        Residus.SetParams("P_ABS_T", "N", "0.00")
        L.Add(Residus)

        For I = 1 To X.P
            L(0).Valeur = X.NomVar(I)
            L(1).Valeur = BHat.CellSansClose(I, 1)
            ' The coefficient variance is sigma² times the matching diagonal of (X'X)^-1. For
            ' example, sigma=2 and a diagonal of 0.25 give variance 1, and a coefficient of 3 then
            ' gives |t| = 3.
            Var = (SigReg ^ 2) * CDbl(Tabinv.Cell(I, I))
            L(2).Valeur = Var
            L(3).Valeur = Math.Sqrt(Var)
            L(4).Valeur = Math.Abs(CDbl(BHat.CellSansClose(I, 1))) / Math.Sqrt(Var)
            L(5).Valeur = 1 - Selrazo.Parseur.Fonctions.ProbT(Math.Abs(CDbl(BHat.CellSansClose(I, 1))) / Math.Sqrt(Var), X.N - X.P)
            ResEst.RempliTab(L, True)
        Next I
        ResEst.RempliFin()
    End Sub
End Class
