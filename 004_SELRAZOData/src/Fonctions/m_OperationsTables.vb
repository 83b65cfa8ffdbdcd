' Implements matrix and statistical operations on tables stored as ".selrazo" files, plus
' conversion between these tables and in-memory matrices. Each operation that builds a table
' follows the same sequence: it points the output at a file named by RenvoiFichier, declares its
' columns with InitTabRes, and gets a reusable row buffer from VariablesAttributs. It then fills
' that buffer and writes it once per row with RempliTab, and ends with RempliFin. Inputs are read
' cell by cell through CellSansClose or line by line through RecupLigneTexte, usually followed by
' one CloseTable once reading is finished. Derived operations such as Corr_Table, covar_Table and
' Exp_Table chain these routines through fixed temporary file names, so the steps must run in
' sequence.
Imports Selrazo.Parseur
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Matrice


Namespace Fonctions
Public Module m_OperationsTables
    ''' <summary>
    ''' Duplicates A's backing file to the ".selrazo" path built from Fic, overwriting any existing
    ''' file, then points B at that copy, so later writes to B leave A's file untouched.
    ''' </summary>
    Public Sub Copie_Table(ByVal A As MyTable, ByRef B As MyTable, ByVal Fic As String)
        System.IO.File.Copy(A.Fichier, RenvoiFichier(Fic, ".selrazo", False), True)
        B.Fichier = RenvoiFichier(Fic, ".selrazo", False)
        '-------end du travail
    End Sub

    Public Sub Prod_Table(ByVal A As MyTable, ByVal B As MyTable, ByRef Prod As MyTable, Optional ByVal Fic As String = "temp._prod", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j, k As Integer
        Dim Som As Double
        ' The product needs as many rows in B as columns in A; otherwise a message is shown and
        ' Prod is left unchanged.
        If Not B.N = A.P Then
            MsgBox("Problème de dimensionnement des matrices pour la multiplication", MsgBoxStyle.Critical)
        Else
            Prod.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
            InitTabRes(Prod, B.P, Pref, , Forma)
            Dim var As MyVariables = Prod.VariablesAttributs()
            ' For a 2x3 A and a 3x2 B, Prod is 2x2, and cell (1,1) is A(1,1)*B(1,1) +
            ' A(1,2)*B(2,1) + A(1,3)*B(3,1). Val reads only a period as decimal separator, so a
            ' cell is parsed up to its first character that is not part of a number.
            For j = 1 To A.N
                For k = 1 To B.P
                    Som = 0
                    For i = 1 To A.P
                        Som = Som + Val(A.CellSansClose(j, i)) * Val(B.CellSansClose(i, k))
                    Next i
                    ' The same buffer is reused for every output row; each of its B.P values is
                    ' overwritten before RempliTab writes the row.
                    var(k - 1).Valeur = Som
                Next k
                Prod.RempliTab(var, True)
            Next j
            A.CloseTable()
            B.CloseTable()
            Prod.RempliFin()
        End If
    End Sub
    ''' <summary>
    ''' Builds the P x P covariance matrix by centring A into a temporary table and dividing each
    ''' cross-product sum by N rather than N-1. For a column holding 1 and 3, the centred values are
    ''' -1 and 1, so its diagonal entry is (1+1)/2 = 1.
    ''' </summary>
    Public Sub covar_Table(ByVal A As MyTable, ByRef Covar As MyTable, Optional ByVal Fic As String = "temp._covar", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j, k As Integer
        Dim Som As Double
        Dim C As New MyTable, B As New MyTable
        Covar.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(Covar, A.P, Pref, , Forma)
        Dim var As MyVariables = Covar.VariablesAttributs()
        ' The centred copy must be complete before the loops below read it, because every
        ' covariance entry comes from C rather than from A.
        Centre_Table(A, C, "temp._Centre")

        For j = 1 To A.P
            For k = 1 To A.P
                Som = 0
                For i = 1 To A.N
                    Som = Som + Val(C.CellSansClose(i, j)) * Val(C.CellSansClose(i, k))
                Next i
                var(k - 1).Valeur = Som / A.N
            Next k
            Covar.RempliTab(var, True)
        Next j

        C.CloseTable()
        Covar.RempliFin()
    End Sub

    ''' <summary>
    ''' Divides every cell by the total of all cells, so the whole result sums to 1. With a total of
    ''' 10, a cell holding 2 becomes 0.2.
    ''' </summary>
    Public Sub Freq_Table(ByVal A As MyTable, ByRef Freq As MyTable, Optional ByVal Fic As String = "temp._freq", Optional ByVal Pref As String = "FREQ", Optional ByVal Forma As String = "0.000")
        Dim i As Integer, j As Integer, tabStr() As String, Fr As Double
        Dim C As New MyTable, B As New MyTable
        Dim Var As MyVariables

        Freq.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)

        Fr = 0
        ' The first pass reads every row only to accumulate the grand total.
        For i = 1 To A.N
            tabStr = A.RecupLigneTexte()
            For j = 0 To UBound(tabStr)
                Fr = Fr + CDbl(Format(tabStr(j)))
            Next j
        Next i
        ' Moves the cursor back to the first row so the second pass rereads the same lines from
        ' the start.
        A.PositionneCurseur(1)
        InitTabRes(Freq, A.P, Pref, , Forma)
        Var = Freq.VariablesAttributs()
        For i = 1 To A.N
            tabStr = A.RecupLigneTexte()
            For j = 0 To UBound(tabStr)
                Var(j).Valeur = CDbl(Format(tabStr(j))) / Fr
            Next j
            Freq.RempliTab(Var, True)
        Next i

        A.CloseTable()
        Freq.RempliFin()
    End Sub

    ''' <summary>
    ''' Divides each cell by the sum of its own row, so every output row sums to 1. A row whose sum
    ''' is 0 gives infinity or NaN values, because Double division does not raise an error.
    ''' </summary>
    Public Sub Profil_Ligne_Table(ByVal A As MyTable, ByRef B As MyTable, Optional ByVal Fic As String = "temp._PL", Optional ByVal Pref As String = "PL", Optional ByVal Forma As String = "0.000")
        Dim i As Integer, j As Integer, tabStr() As String, Fr As Double
        Dim Var As MyVariables

        B.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)

        Dim colStr(A.P) As String

        InitTabRes(B, A.P, Pref, , Forma)
        Var = B.VariablesAttributs()
        For i = 1 To A.N
            ' The row total is reset for each line, unlike Freq_Table, which uses a single grand
            ' total.
            Fr = 0
            tabStr = A.RecupLigneTexte()
            For j = 0 To UBound(tabStr)
                Fr = Fr + CDbl(Format(tabStr(j)))
            Next j
            For j = 1 To A.P
                Var(j - 1).Valeur = CDbl(Format(tabStr(j - 1))) / Fr
            Next j
            B.RempliTab(Var, True)
        Next i

        B.RempliFin()
    End Sub

    ''' <summary>
    ''' Produces column profiles in transposed form: output row i holds column i of A divided by
    ''' that column's sum, so the result has A.P rows and A.N columns. A column holding 1 and 3 is
    ''' stored as "1§3" with sum 4 and becomes the row 0.25, 0.75.
    ''' </summary>
    Public Sub Profil_Colonne_Table(ByVal A As MyTable, ByRef B As MyTable, Optional ByVal Fic As String = "temp._PC", Optional ByVal Pref As String = "PC", Optional ByVal Forma As String = "0.000")
        Dim i As Integer, j As Integer, tabStr() As String, TabStr2() As String, Fr() As Double
        Dim tStr() As String
        Dim Var As MyVariables

        B.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)

        A.PositionneCurseur(1)
        tabStr = A.RecupLigneTexte()
        ReDim tStr(UBound(tabStr)), Fr(UBound(tabStr))
        For j = 0 To UBound(tabStr)
            tStr(j) = tabStr(j)
            Fr(j) = CDbl(tabStr(j))
        Next j
        For i = 2 To A.N
            tabStr = A.RecupLigneTexte()
            For j = 0 To UBound(tabStr)
                tStr(j) = tStr(j) & "§" & tabStr(j)
                Fr(j) = Fr(j) + CDbl(tabStr(j))
            Next j
        Next i

        ' The output has one column per row of A, because each output row is a whole column of A.
        InitTabRes(B, A.N, Pref, , Forma)
        Var = B.VariablesAttributs()
        For i = 1 To A.P
            ' Splitting on "§" recovers the column's N values in their original row order.
            TabStr2 = Split(tStr(i - 1), "§")
            For j = 1 To A.N
                Var(j - 1).Valeur = CDbl(TabStr2(j - 1)) / Fr(i - 1)
            Next j
            B.RempliTab(Var, True)
        Next i

        B.RempliFin()
    End Sub


    ''' <summary>
    ''' Same as covar_Table but without centring, so each entry is the mean of the products of two
    ''' raw columns, sum(Aij*Aik)/N.
    ''' </summary>
    Public Sub covar_Table_Non_Centrée(ByVal A As MyTable, ByRef Covar As MyTable, Optional ByVal Fic As String = "temp._CovarC", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j, k As Integer
        Dim Som As Double

        Covar.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(Covar, A.P, Pref, , Forma)
        Dim var As MyVariables = Covar.VariablesAttributs()

        For j = 1 To A.P
            For k = 1 To A.P
                Som = 0
                For i = 1 To A.N
                    Som = Som + Val(A.CellSansClose(i, j)) * Val(A.CellSansClose(i, k))
                Next i
                var(k - 1).Valeur = Som / A.N
            Next k
            Covar.RempliTab(var, True)
        Next j
        A.CloseTable()
        Covar.RempliFin()
    End Sub

    ''' <summary>
    ''' Subtracts each column's mean from every cell of that column, so every output column has mean
    ''' 0.
    ''' </summary>
    Public Sub Centre_Table(ByVal A As MyTable, ByRef Cent As MyTable, Optional ByVal Fic As String = "temp._Centre", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer
        Dim Moy() As Double

        Cent.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(Cent, A.P, Pref, , Forma)
        Dim var As MyVariables = Cent.VariablesAttributs()
        ' Moy is indexed from 1 to P to match the column numbers; slot 0 is not used.
        ReDim Moy(A.P)
        ' All means are computed before any row is written; each Moy_Table call rereads its column
        ' in full.
        For j = 1 To A.P
            Moy(j) = Moy_Table(A, j)
        Next j
        For i = 1 To A.N
            For j = 1 To A.P
                var(j - 1).Valeur = Val(A.CellSansClose(i, j)) - Moy(j)
            Next j
            Cent.RempliTab(var, True)
        Next i

        A.CloseTable()
        Cent.RempliFin()
    End Sub

    ''' <summary>
    ''' Standardises each column to mean 0 and unit population standard deviation. For values 1 and
    ''' 3, the mean is 2 and the deviation is 1, giving -1 and 1.
    ''' </summary>
    Public Sub C_R_Table(ByVal A As MyTable, ByRef CR As MyTable, Optional ByVal Fic As String = "temp._CentreR", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer
        Dim Moy() As Double, EcartType() As Double, Df() As String

        CR.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(CR, A.P, Pref, , Forma)

        ReDim Moy(A.P), EcartType(A.P), Df(A.P)
        For j = 1 To A.P
            Moy(j) = Moy_Table(A, j)
            ' The deviation is the square root of Var_Table, which divides by N.
            EcartType(j) = System.Math.Sqrt(Var_Table(A, j))
        Next j
        InitTabRes(CR, A.P, "COL")
        Dim var As MyVariables = CR.VariablesAttributs()
        For i = 1 To A.N
            For j = 1 To A.P
                ' A constant column has zero deviation, and its cells are written as 0 instead of
                ' being divided.
                If EcartType(j) > 0 Then
                    var(j - 1).Valeur = (Val(A.CellSansClose(i, j)) - Moy(j)) / EcartType(j)
                Else : var(j - 1).Valeur = 0
                End If
            Next j
            CR.RempliTab(var, True)
        Next i

        A.CloseTable()
        CR.RempliFin()
    End Sub

    ''' <summary>
    ''' The covariance of standardised columns is their correlation matrix, so this chains C_R_Table
    ''' into covar_Table through the file "temp._CentreR".
    ''' </summary>
    Public Sub Corr_Table(ByVal A As MyTable, ByRef Corr2 As MyTable, Optional ByVal Fic As String = "temp._Corr", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim CRr As New MyTable
        C_R_Table(A, CRr, "temp._CentreR")
        covar_Table(CRr, Corr2, Fic, Pref, Forma)
    End Sub

    ''' <summary>
    ''' Raises the square table A to the power Deg by repeated multiplication through the temporary
    ''' copy "temp._tempo11". For Deg = 3, Expo holds A·A after the first pass, that result is
    ''' copied back, and the second pass gives A²·A. For Deg below 2 the loop does not run and Expo
    ''' is not written.
    ''' </summary>
    Public Sub Exp_Table(ByVal A As MyTable, ByRef Expo As MyTable, ByVal Deg As Integer, Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i As Integer
        Dim Temp1 As New MyTable
        Copie_Table(A, Temp1, "temp._tempo11")
        For i = 2 To Deg
            ' Prod_Table writes to its default file "temp._prod", and Copie_Table then makes Temp1
            ' a separate copy of it, so the next pass reads the previous power while Expo is
            ' rewritten.
            Prod_Table(Temp1, A, Expo, , Pref, Forma)
            Copie_Table(Expo, Temp1, "temp._tempo11")
        Next i
        ' Deletes the temporary power file once the last product is built.
        Kill(RenvoiFichier("temp._tempo11", ".selrazo", False))
    End Sub

    Public Sub Som_Table(ByVal A As MyTable, ByVal B As MyTable, ByRef Som As MyTable, Optional ByVal Fic As String = "temp._Som", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer
        ' Both tables must have the same number of rows and the same number of columns; otherwise
        ' a message is shown and Som is not written.
        If Not A.N = B.N Or Not A.P = B.P Then
            MsgBox("problème de dimensionnement des matrices pour la somme", MsgBoxStyle.Critical)
        Else
            Som.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
            InitTabRes(Som, A.P, Pref, , Forma)
            Dim var As MyVariables = Som.VariablesAttributs()
            For i = 1 To A.N
                For j = 1 To A.P
                    var(j - 1).Valeur = Val(A.CellSansClose(i, j)) + Val(B.CellSansClose(i, j))
                Next j
                Som.RempliTab(var, True)
            Next i
            A.CloseTable()
            Som.RempliFin()
        End If
    End Sub

    Public Sub Dif_Table(ByVal A As MyTable, ByVal B As MyTable, ByRef Dif As MyTable, Optional ByVal Fic As String = "temp._Diff", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer
        ' Uses the same dimension check as Som_Table; the result cell is A minus B.
        If Not A.N = B.N Or Not A.P = B.P Then
            MsgBox("problème de dimensionnement des matrices pour la différence", MsgBoxStyle.Critical)
        Else
            Dif.Fichier = RenvoiFichier(Fic, ".selrazo", False)
            InitTabRes(Dif, A.P, Pref, , Forma)
            Dim var As MyVariables = Dif.VariablesAttributs()
            For i = 1 To A.N
                For j = 1 To A.P
                    var(j - 1).Valeur = Val(A.CellSansClose(i, j)) - Val(B.CellSansClose(i, j))
                Next j
                Dif.RempliTab(var, True)
            Next i
            A.CloseTable()
            B.CloseTable()
            Dif.RempliFin()
        End If
    End Sub

    ''' <summary>
    ''' Multiplies every cell of A by the scalar C, keeping A's shape.
    ''' </summary>
    Public Sub cXTable(ByVal C As Double, ByVal A As MyTable, ByRef B As MyTable, Optional ByVal Fic As String = "temp._CxT", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer

        B.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(B, A.P, Pref, , Forma)
        Dim var As MyVariables = B.VariablesAttributs()
        For i = 1 To A.N
            For j = 1 To A.P
                var(j - 1).Valeur = C * Val(A.CellSansClose(i, j))
            Next j
            B.RempliTab(var, True)
        Next i
        A.CloseTable()
        B.RempliFin()
    End Sub

    ''' <summary>
    ''' Adds the scalar C to every cell of A, keeping A's shape.
    ''' </summary>
    Public Sub cpTable(ByVal C As Double, ByVal A As MyTable, ByRef B As MyTable, Optional ByVal Fic As String = "temp._CpT", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer

        B.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(B, A.P, Pref, , Forma)
        Dim var As MyVariables = B.VariablesAttributs()
        For i = 1 To A.N
            For j = 1 To A.P
                var(j - 1).Valeur = C + Val(A.CellSansClose(i, j))
            Next j
            B.RempliTab(var, True)
        Next i
        A.CloseTable()
        B.RempliFin()
    End Sub

    ''' <summary>
    ''' Arithmetic mean of one column over all N rows; a table with no rows gives 0/0, which is NaN.
    ''' </summary>
    Public Function Moy_Table(ByVal A As MyTable, ByVal col As Integer) As Double
        Dim i As Integer, Moy As Double
        Moy = 0
        For i = 1 To A.N
            Moy = Moy + Val(A.CellSansClose(i, col))
        Next i
        A.CloseTable()
        Moy = Moy / A.N
        Moy_Table = Moy
    End Function
    Public Function Sum_Col_Table(ByVal A As MyTable, ByVal col As Integer) As Double
        Dim i As Integer, Sum As Double
        Sum = 0
        For i = 1 To A.N
            ' Each period is replaced with a comma before conversion, and CDbl then parses the
            ' text using the current culture's number format.
            Sum = Sum + CDbl(Format(Replace(A.CellSansClose(i, col), ".", ",")))
        Next i
        A.CloseTable()
        Sum_Col_Table = Sum
    End Function

    Public Function Sum_Ligne_Table(ByVal A As MyTable, ByVal Ligne As Integer) As Double
        Dim j As Integer, Sum As Double, tabSTr() As String
        Sum = 0
        ' Sums the line at the table's current cursor position; each call consumes one line
        ' through RecupLigneTexte.
        tabSTr = A.RecupLigneTexte()
        For j = 0 To UBound(tabSTr)
            Sum = Sum + CDbl(Format(tabSTr(j)))
        Next j
        Sum_Ligne_Table = Sum
    End Function


    ''' <summary>
    ''' Population variance of one column: the squared deviations from the mean are divided by N.
    ''' The values 1 and 3 give ((1-2)² + (3-2)²)/2 = 1.
    ''' </summary>
    Public Function Var_Table(ByVal A As MyTable, ByVal col As Integer) As Double
        Dim i As Integer, Var As Double, Moy As Double
        Var = 0
        Moy = Moy_Table(A, col)
        For i = 1 To A.N
            Var = Var + System.Math.Pow(Val(A.CellSansClose(i, col)) - Moy, 2)
        Next i
        A.CloseTable()
        Var = Var / A.N
        Var_Table = Var
    End Function

    ''' <summary>
    ''' Largest sum of absolute values across the rows. For rows (1, -4) and (2, 2), the sums are 5
    ''' and 4, so the result is 5. An empty table gives 0.
    ''' </summary>
    Public Function N_L_Table(ByVal A As MyTable) As Double
        Dim i As Integer, j As Integer, SomLigne As Double, No As Double
        No = 0
        For i = 1 To A.N
            SomLigne = 0
            For j = 1 To A.P
                SomLigne = SomLigne + System.Math.Abs(Val(A.CellSansClose(i, j)))
            Next j
            If SomLigne > No Then No = SomLigne
        Next i
        A.CloseTable()
        N_L_Table = No
    End Function

    ''' <summary>
    ''' Largest sum of absolute values down the columns, built by the same method as N_L_Table but
    ''' with the loops swapped.
    ''' </summary>
    Public Function N_C_table(ByVal A As MyTable) As Double
        Dim i As Integer, j As Integer, SomColonne As Double, No As Double
        No = 0
        For j = 1 To A.P
            SomColonne = 0
            For i = 1 To A.N
                SomColonne = SomColonne + System.Math.Abs(Val(A.CellSansClose(i, j)))
            Next i
            If SomColonne > No Then No = SomColonne
        Next j
        A.CloseTable()
        N_C_table = No
    End Function

    ''' <summary>
    ''' Sum of the squares of all cells, returned without taking the square root.
    ''' </summary>
    Public Function N_Cart_Table(ByVal A As MyTable) As Double
        Dim i As Integer, j As Integer, No As Double
        No = 0
        For i = 1 To A.N
            For j = 1 To A.P
                No = No + Val(A.CellSansClose(i, j)) * Val(A.CellSansClose(i, j))
            Next j
        Next i
        A.CloseTable()
        N_Cart_Table = No
    End Function
    ''' <summary>
    ''' Square root of N_Cart_Table; the cells 3 and 4 give sqrt(25) = 5.
    ''' </summary>
    Public Function N_Cart_Vec_Table(ByVal A As MyTable) As Double
        Dim No As Double
        No = System.Math.Sqrt(N_Cart_Table(A))
        N_Cart_Vec_Table = No
    End Function

    ''' <summary>
    ''' Writes an na x na table holding 1 on the diagonal and 0 everywhere else.
    ''' </summary>
    Public Sub Id_Table(ByRef Id As MyTable, ByVal na As Integer, Optional ByVal Fic As String = "temp._Id")
        Dim i As Integer, j As Integer

        Id.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(Id, na, "COL")
        Dim var As MyVariables = Id.VariablesAttributs()
        For i = 1 To na
            For j = 1 To na
                If i = j Then var(j - 1).Valeur = 1
                If i <> j Then var(j - 1).Valeur = 0
            Next j
            Id.RempliTab(var, True)
        Next i
        Id.RempliFin()
    End Sub

    ''' <summary>
    ''' Writes an na x pa table with every cell set to 1.
    ''' </summary>
    Public Sub One_Table(ByRef One As MyTable, ByVal na As Integer, ByVal pa As Integer, Optional ByVal Fic As String = "temp._One")
        Dim i As Integer, j As Integer

        One.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(One, pa, "COL")
        Dim var As MyVariables = One.VariablesAttributs()
        For i = 1 To na
            For j = 1 To pa
                var(j - 1).Valeur = 1
            Next j
            One.RempliTab(var, True)
        Next i
        One.RempliFin()
    End Sub

    ''' <summary>
    ''' Euclidean distance between the first columns of A and B over A's rows; B must have at least
    ''' A.N rows.
    ''' </summary>
    Public Function Distance_Table(ByVal A As MyTable, ByVal B As MyTable) As Double
        Dim i As Integer, Dist As Double
        Dist = 0
        For i = 1 To A.N
            Dist = Dist + System.Math.Pow(Val(A.CellSansClose(i, 1)) - Val(B.CellSansClose(i, 1)), 2)
        Next i
        Dist = System.Math.Sqrt(Dist)
        A.CloseTable()
        Distance_Table = Dist
    End Function

    ''' <summary>
    ''' Mean of the squared values in the first column, with no centring, so it equals the variance
    ''' only when the mean is 0.
    ''' </summary>
    Public Function Var_Vec_Table(ByVal Vect As MyTable) As Double
        Dim i As Integer, Var As Double
        Var = 0
        For i = 1 To Vect.N
            Var = Var + System.Math.Pow(Val(Vect.CellSansClose(i, 1)), 2)
        Next i
        Var = Var / Vect.N
        Vect.CloseTable()
        Var_Vec_Table = Var
    End Function

    Public Function Moy_Vec_Table(ByVal Vect As MyTable) As Double
        Dim i As Integer, Moy As Double
        Moy = 0
        For i = 1 To Vect.N
            Moy = Moy + Val(Vect.CellSansClose(i, 1))
        Next i
        Moy = Moy / Vect.N
        Vect.CloseTable()
        Moy_Vec_Table = Moy
    End Function

    ''' <summary>
    ''' Searches rows 1+Tronq to N-Tronq only; with Tronq = 1 and N = 5, rows 2 to 4 are scanned.
    ''' The search starts at 1000000, so if no scanned value is smaller, 1000000 is returned.
    ''' </summary>
    Public Function Min_Vec_Table(ByVal Vect As MyTable, ByVal Tronq As Integer) As Double
        Dim i As Integer, Min As Double
        Min = 1000000
        For i = 1 + Tronq To Vect.N - Tronq
            If CDbl(Vect.Cell(i, 1)) < Min Then Min = Val(Vect.CellSansClose(i, 1))
        Next i
        Vect.CloseTable()
        Min_Vec_Table = Min
    End Function

    ''' <summary>
    ''' Uses the same trimmed range as Min_Vec_Table. The search starts at 0, so if no scanned value
    ''' is greater than 0, the result is 0.
    ''' </summary>
    Public Function Max_Vec_Table(ByVal Vect As MyTable, ByVal Tronq As Integer) As Double
        Dim i As Integer, Max As Double
        Max = 0
        For i = 1 + Tronq To Vect.N - Tronq
            If CDbl(Vect.Cell(i, 1)) > Max Then Max = Val(Vect.CellSansClose(i, 1))
        Next i
        Vect.CloseTable()
        Max_Vec_Table = Max
    End Function

    ''' <summary>
    ''' Swaps rows and columns: the output has A.N columns and one row per column of A.
    ''' </summary>
    Public Sub Transpo_Table(ByVal A As MyTable, ByRef Transpo As MyTable, Optional ByVal Fic As String = "temp._transpo", Optional ByVal Pref As String = "COL", Optional ByVal Forma As String = "")
        Dim i, j As Integer

        Transpo.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        InitTabRes(Transpo, A.N, Pref, , Forma)
        Dim var As MyVariables = Transpo.VariablesAttributs()
        For i = 1 To A.P
            For j = 1 To A.N
                ' Cells are copied as text with periods replaced by commas, rather than parsed as
                ' numbers.
                var(j - 1).Valeur = A.CellSansClose(j, i).Replace(".", ",")
            Next j
            Transpo.RempliTab(var, True)
        Next i
        A.CloseTable()
        Transpo.RempliFin()
    End Sub

    ''' <summary>
    ''' Replaces Ta with a new table holding the matrix's N rows and P columns, with every column of
    ''' type Typ.
    ''' </summary>
    Public Sub Put_MatDansTable(ByVal M As ClasseMatrice, ByRef Ta As MyTable, ByVal Fic As String, Optional ByVal Forma As String = "", Optional ByVal Pref As String = "COL", Optional ByVal Typ As String = "N")
        Dim i As Integer, j As Integer, Var As MyVariables

        Ta = New MyTable

        Ta.NouveauFichier = RenvoiFichier(Fic, ".selrazo", False)
        'creer une table temporaire en fonction de la representation de la table
        InitTabRes(Ta, M.P, Pref, , Forma, Typ)
        ' The row buffer is a Clone of the column definitions set up just above.
        Var = Ta.mVariables.Clone

        For i = 1 To M.N
            For j = 1 To M.P
                ' Zero entries are written as "," rather than 0; Put_TableDansMat reads "," back
                ' as 0, so the two routines round-trip.
                If M.T(i, j) <> 0 Then
                    Var(j - 1).Valeur = M.T(i, j)
                Else
                    Var(j - 1).Valeur = ","
                End If
            Next j
            Ta.RempliTab(Var, True)
        Next i

        Ta.RempliFin()
    End Sub

    ''' <summary>
    ''' Fills a new matrix from the table's rows in cursor order; cells holding "," or non-numeric
    ''' text become 0.
    ''' </summary>
    Public Sub Put_TableDansMat(ByVal Ta As MyTable, ByRef M As ClasseMatrice)
        Dim Tab() As String, i As Integer, j As Integer

        M = New ClasseMatrice
        M.N = Ta.N
        M.P = Ta.P
        For i = 1 To M.N
            Tab = Ta.RecupLigneTexte()
            For j = 1 To M.P
                If Tab(j - 1) = "," Then
                    M.T(i, j) = 0
                Else
                    If Not IsNumeric(Tab(j - 1)) Then
                        M.T(i, j) = 0
                    Else
                        M.T(i, j) = CDbl(Tab(j - 1))
                    End If
                End If
            Next j
        Next i
        Ta.CloseTable()
    End Sub

    Public Sub Put_TableNumDansMat(ByVal Ta As MyTable, ByRef M As ClasseMatrice)
        ' ColNum(0) is a placeholder, and the 1-based indices of the numeric columns are appended
        ' after it. If columns 1 and 3 are numeric, ColNum is {0, 1, 3} and the matrix gets 2
        ' columns.
        Dim Tab() As String, i As Integer, j As Integer, ColNum(0) As Integer

        M = New ClasseMatrice
        For i = 1 To Ta.P
            If MyVariable.IsTypeNumeric(Ta.mVariables(i - 1).mType) Then
                ReDim Preserve ColNum(UBound(ColNum) + 1)
                ColNum(UBound(ColNum)) = i
            End If
        Next i

        M.N = Ta.N
        M.P = UBound(ColNum)
        For i = 1 To M.N
            Tab = Ta.RecupLigneTexte()
            For j = 1 To M.P
                ' Matrix column j reads table column ColNum(j), so non-numeric columns are skipped
                ' and the remaining columns keep their relative order.
                If Tab(ColNum(j) - 1) = "," Then
                    M.T(i, j) = 0
                Else
                    If Not IsNumeric(Tab(ColNum(j) - 1)) Then
                        M.T(i, j) = 0
                    Else
                        M.T(i, j) = CDbl(Tab(ColNum(j) - 1))
                    End If
                End If
            Next j
        Next i
        Ta.CloseTable()
    End Sub

    ''' <summary>
    ''' Builds NBCol column definitions and passes them to InitTab. Names come from the
    ''' space-separated ListeNomVar, and missing or empty entries fall back to Pref followed by the
    ''' column number: "X Y" with three columns and Pref "COL" gives X, Y, COL3.
    ''' </summary>
    Public Sub InitTabRes(ByRef Ta As MyTable, ByVal NBCol As Integer, Optional ByVal Pref As String = "COL", Optional ByVal ListeNomVar As String = "", Optional ByVal Forma As String = "", Optional ByVal Typ As String = "N", Optional ByVal Lon As Integer = 256)
        Dim i As Integer, Var As MyVariable, VarAttribut As New MyVariables, tabStr(0) As String

        If Not ListeNomVar = "" Then tabStr = Split(ListeNomVar)

        For i = 1 To NBCol
            Var = New MyVariable
            If UBound(tabStr) >= i - 1 Then
                If Not tabStr(i - 1) = "" Then
                    Var.Nom = tabStr(i - 1)
                Else : Var.Nom = Pref & i
                End If
            Else
                If i = 1 Then
                    If Not tabStr(0) = "" Then
                        Var.Nom = tabStr(0)
                    Else : Var.Nom = Pref & i
                    End If
                Else
                    Var.Nom = Pref & i
                End If
            End If
            Var.mType = MyVariable.GetTypeVariable(Typ)
            Var.mFormat = Forma
            ' Only columns of type C receive the length Lon.
            If Var.mType = MyVariable.TypeDeVariable.C Then Var.Longueur = Lon
            VarAttribut.Add(Var)
        Next i
        Ta.InitTab(VarAttribut)
    End Sub

End Module
End Namespace
