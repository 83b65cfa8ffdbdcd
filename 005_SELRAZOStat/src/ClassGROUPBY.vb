' Computes summary statistics for each group of rows in a table and writes one output row per
' group. SetProcOptions checks the procedure options and stages a temporary copy of the input,
' either through a generated script when a WHERE is given or by copying only the needed columns.
' It then points Table and TableDeSortie at the copy and at the output, and calls Execute. Execute
' resolves column indices, assigns each row number to a group keyed on its class values, splits
' the input into chunk files of four pages, and runs CalculeFonc once per group. The parsed
' function, column and index lists are instance state shared by these steps, so VariablesSTAT and
' VariablesClasses must be set before Execute.
Imports Selrazo.Data
Imports Selrazo.Config
Imports System
Imports System.Text
Imports System.IO
Imports Selrazo.Utilities.Utilitaire
Imports Selrazo.Stat.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Index



public Class ClassGROUPBY
	Private Gcl As New GereClasses
	Private mFicOut As String
	''' <summary>
	''' Chunk file streams and their writers, indexed by chunk number and grown one slot at a time
	''' by InitFS.
	''' </summary>
	Private FS() As FileStream
	Private Fil() As BinaryWriter
	''' <summary>
	''' One table per chunk file, opened by InitPages so CalculeFonc can read rows back by chunk and
	''' row-in-chunk.
	''' </summary>
	Private mTPages() As MyTable
	''' <summary>
	''' Pages copied into each chunk file; GetTableLigne relies on the same value to locate a row.
	''' </summary>
	Private Const NBPagesParFichier As Integer = 4
	''' <summary>
	''' Template for one output row: class columns first, then one numeric column per statistic; its
	''' values are overwritten for every group before being written.
	''' </summary>
	Private Vars As New MyVariables
	Private TableSortie As MyTable
	Private IsClassVar As Boolean = False, IsVarNum As Boolean = False
	Private ListeFonctions As New MyStringArray
	Private ListeVariableStat As New MyStringArray
	''' <summary>
	''' Parallel to ListeFonctions and ListeVariableStat; an entry of -1 means the statistic has no
	''' source column.
	''' </summary>
	Private IndiceVariableSTAT As New MyRowIDArray
	Private IndiceVariableSTATOut As New MyRowIDArray 'Indices des variables statistiques de sortie
	Private IndiceVariableCLASSEOut As New MyRowIDArray 'Indices des variables classe de sortie
	Private ListeVariableClasse As New MyStringArray
	Private ListeVariableSTATOut As New MyStringArray
	Private IndiceVariableCLASSE As New MyRowIDArray
	Private ListeFoncDispo As MyStringArray
	''' <summary>
	''' Input table, normally the temporary copy; Execute deletes its file when it finishes.
	''' </summary>
	Private mTa As New Selrazo.Data.MyTable
	Private mNbrempli As Integer

	Public Event AffichePanel(NumPanel As Int16, Texte As String)
	Public Event InfoLog(Info As String)
	Public Event Compile(Code As String, Silent As Boolean, Forced As Boolean)
	Public Event CopieFicSansDecomp(TabIn As String, TabOut As String, KeepVars As String)

	Public Sub New()
		' Only these function names are accepted by VariablesSTAT; any other name throws.
		Dim l_Texte = "COUNT,SUM,MEAN,MAX,MIN,VAR,STD,MISSING,SKEWNESS,KURTOSIS"
		ListeFoncDispo = Selrazo.Config.MyCodeFonctions.GetArrayValues(l_Texte, ",")
	End Sub

	Public Property Table As String	
		Get
			Return mTa.Fichier
		End Get
		Set
			mTa.Fichier = RenvoiFichier(Value, ".selrazo", False)
		End Set
	End Property

	Public Overloads Property TableDeSortie As String	
		Get
			Return mFicOut
		End Get
		Set
			mFicOut = RenvoiFichier(Value, ".selrazo", False)
			mNbrempli = 0
		End Set
	End Property

	Public WriteOnly Property VariablesSTAT As String
		Set(value As String)
			' Example: "sum(x) as tot, count(*)" becomes the items "SUM(X) AS TOT" and "COUNT(*)".
			' The first gives output TOT, column X and function SUM. The second keeps "COUNT(*)"
			' as its output text, with an empty column and function COUNT.
			Dim ListeVar As MyStringArray = Selrazo.Config.MyCodeFonctions.GetArrayValues(value.ToUpper.Trim, ",")
			Dim Item As MyStringArray
			Dim l_Fct As String, l_Var As String

			ListeFonctions.Clear
			ListeVariableStat.Clear
			ListeVariableSTATOut.Clear
			For i As Integer = 0 To ListeVar.Count -1
				Item = Selrazo.Config.MyCodeFonctions.GetArrayValues(ListeVar(i), " AS ")
				If Item.Count > 1 Then
					ListeVariableSTATOut.Add(Item(1))
				Else
					ListeVariableSTATOut.Add(Item(0))
				End If
				l_Var = Selrazo.Config.MyCodeFonctions.GetStringDansParentheses(Item(0).Trim, 1)
				l_Var = l_Var.Trim
				If l_Var = "" Then
					' Raised when the text inside the parentheses is empty after trimming.
					Throw(New InvalidCastException("ERREUR:" & vbTab & "La liste des fonctions statistiques comportent des erreurs : " & ListeVar(i)))
				Else
					' "*" is stored as an empty column name, which makes the statistic count rows
					' rather than read a column.
					If l_Var = "*" Then l_Var = ""
					' The function name is whatever precedes the first opening parenthesis.
					l_Fct = Item(0).Substring(0, Item(0).IndexOf("(")).ToUpper.Trim
					If ListeFoncDispo.Contains(l_Fct) Then
						ListeFonctions.Add(l_Fct)
						ListeVariableStat.Add(l_Var)
					Else
						Throw(New InvalidCastException("ERREUR:" & vbTab & l_Fct & " n'est pas une fonction statistique reconnue."))
					End If
				End If
			Next
		End Set
	End Property

	Public WriteOnly Property VariablesClasses As String
		Set(value As String)
			ListeVariableClasse = Selrazo.Config.MyCodeFonctions.GetArrayValues(value.ToUpper.Trim, ",")
		End Set
	End Property

	Public Sub SetProcOptions(P As MyProc)
		Dim l_Start As DateTime, l_Chaine As String, Temps As TimeSpan, l_Tab As New MyTable, Msg As String
		Dim l_Varsnuple As String

		' The whole procedure runs only when TABLE is given together with STATS or CLASS;
		' otherwise the call does nothing.
		If (P.Item("TABLE").IsInit And (P.Item("STATS").IsInit Or P.Item("CLASS").IsInit)) Then
			l_Tab.Fichier = RenvoiFichier(P.Item("TABLE").Texte, ".selrazo", False)
			' A table with zero observations is reported as nonexistent.
			If l_Tab.N = 0 Then
				Throw(New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE").Texte & " n'existe pas"))
			End If
			IsClassVar = P.Item("CLASS").IsInit
			If IsClassVar Then
				l_Tab.IsVarInTab(P.Item("CLASS").Texte, Msg)
				If Msg <> "" Then
					Throw(New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Msg & " n'appartiennent pas à la table " & P.Item("TABLE").Texte))
				End If
			End If
			If P.Item("CLASS").IsInit Then VariablesClasses = P.Item("CLASS").Texte
			IsVarNum = P.Item("STATS").IsInit
			If IsVarNum Then
				If P.Item("STATS").Texte <> "" Then
					VariablesSTAT = P.Item("STATS").Texte
					' Only named columns are checked, because GetStringVarStatUsed skips the empty
					' names produced by "*".
					l_Tab.IsVarInTab(GetStringVarStatUsed, Msg)
					If Msg <> "" Then
						Throw(New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Msg & " n'appartiennent pas à la table " & P.Item("TABLE").Texte))
					End If
				End If
			End If

			l_Start = Now
			RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc GROUPBY, " & l_Start.ToLongDateString() & " " & l_Start.ToLongTimeString)
			RaiseEvent InfoLog("")

			If P.Item("WHERE").IsInit Then
				' Builds a script that creates temp._Stat from the source, keeping the class and
				' statistic columns and applying the WHERE filter; it is raised with Silent and
				' Forced both true.
				l_Chaine = "Tab temp._Stat;Ouvre " & P.Item("TABLE").Texte
				l_Chaine = l_Chaine & "; Keep " & P.Item("CLASS").Texte.Replace(",", " ") & " " & GetStringVarStatUsed
				l_Chaine = l_Chaine & "; Where " & P.Item("WHERE").Texte
				l_Chaine = l_Chaine & "; Fintab ;"
				RaiseEvent Compile(l_Chaine, True, True)
			Else
				l_Varsnuple = ""
				If IsClassVar Then l_Varsnuple = l_Varsnuple & P.Item("CLASS").Texte.Replace(",", " ")
				If IsVarNum Then l_Varsnuple = l_Varsnuple & " " & GetStringVarStatUsed
				' When no column is named, the whole source file is copied rather than a column
				' subset.
				If l_Varsnuple.Trim = "" Then
					System.IO.File.Copy(RenvoiFichier(P.Item("TABLE").Texte, ".selrazo", False), RenvoiFichier("temp._Stat", ".selrazo", False), True)
					System.IO.File.Copy(RenvoiFichier("temp._Stat", ".selrazo", False), RenvoiFichier("temp._Stat2", ".selrazo", False), True)
				Else
					RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp._Stat", l_Varsnuple)
					System.IO.File.Copy(RenvoiFichier("temp._Stat", ".selrazo", False), RenvoiFichier("temp._Stat2", ".selrazo", False), True)
				End If
			End If

			' Must follow the creation of the temporary copy, since Execute reads this file and
			' deletes it at the end.
			Table = "TEMP._Stat"
			If P.Item("TABOUT").IsInit Then
				TableDeSortie = P.Item("TABOUT").Texte
			End If
       Execute
       
			' Reopens the result only to report its row and column counts in the log.
			Dim l_TabRés As New MyTable
			If P.Item("TABOUT").IsInit Then
				l_TabRés.Fichier = RenvoiFichier(P.Item("TABOUT").GetString(""), ".selrazo", False)
				RaiseEvent InfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & P.Item("TABOUT").GetString(""))
				RaiseEvent InfoLog(vbTab & vbTab & "NB OBS : " & Format(l_TabRés.N, "# ##0") & "   ; NB VAR : " & l_TabRés.P)
			Else
				l_TabRés.Fichier = RenvoiFichier("TEMP._ResStat", ".selrazo", False)
				RaiseEvent InfoLog(vbTab & vbTab & "CREATION DE LA TABLE : TEMP._ResStat")
				RaiseEvent InfoLog(vbTab & vbTab & "NB OBS : " & Format(l_TabRés.N, "# ##0") & "   ; NB VAR : " & l_TabRés.P)
			End If
			RaiseEvent InfoLog("")

			Temps = Now.Subtract(l_Start)
			RaiseEvent InfoLog("NOTE: Fin de la procédure GROUPBY, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(Temps))
       
			' Without TABOUT the result goes to TEMP._ResStat and is displayed through a generated
			' AFFICHE script.
			If Not P.Item("TABOUT").IsInit Then
				l_Chaine = "Proc AFFICHE ; Table TEMP._ResStat ; Finproc ;"
				RaiseEvent Compile(l_Chaine, True, True)
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the statistic columns as a space-separated list for the Keep clause and IsVarInTab;
	''' entries made from "*" are left out.
	''' </summary>
	Private Function GetStringVarStatUsed() As String
		Dim l_Res As String = ""

		For i As Integer = 0 To ListeVariableStat.Count - 1
			If ListeVariableStat(i) <> "" Then
				l_Res = l_Res & ListeVariableStat(i) & " "
			End If
		Next

		Return l_Res.Trim
	End Function

	Public Sub Execute()
		Dim Classe As Integer, l_Tabvar() As String, l_tabValeur() As String, l_ItemClasse As Integer
		Dim Classe_i_1 As Integer
		Dim l_Var As MyVariable, l_VarOut As MyVariable, l_mot As New StringBuilder
		Dim l_Valeur As String

		' Group 0 exists up front so that the no-class branch has a bucket for every row.
		Gcl.Add(0)
		If ListeVariableStat.Count > 0 Then
			ReDim l_TabVar(ListeVariableStat.Count - 1)
			For i As Integer = 0 To ListeVariableStat.Count - 1
				Classe = mTa.mVariables.IndiceVariable(ListeVariableStat(i))
				' An empty name is accepted whatever the lookup returns; an index of -1 later
				' makes CalculeFonc count every row.
				If Classe > -1 Or ListeVariableStat(i) = "" Then
					IndiceVariableSTAT.Add(Classe)
				Else
					Throw(New InvalidCastException("ERREUR :" & vbTab & "La variable " & ListeVariableStat(i).ToUpper & " n'existe pas."))
				End If
			Next
		End If
		If IsClassVar Then
			For L_i As Integer = 0 To ListeVariableClasse.Count - 1
				l_itemClasse = mTa.mVariables.IndiceVariable(ListeVariableClasse(L_i))
				If l_itemClasse > -1 Then
					IndiceVariableCLASSE.Add(l_itemClasse)
				Else
					Throw(New InvalidCastException("ERREUR :" & vbTab & "La variable " & ListeVariableClasse(L_i).ToUpper & " n'existe pas."))
				End If
			Next
			ReDim l_Tabvar(IndiceVariableCLASSE.Count - 1)
			Dim ValDef As String = ""
			' For each row, the class values are joined with "§" to form a key. For example, SEX=F
			' and AGE=30 give "F§30" once the trailing separator is removed.
			For Ligne As Integer = 1 To mTa.N
				l_tabValeur = mTa.RecupLigneTexte(Ligne)
				l_Valeur = ""
				For i As Integer = 0 To ListeVariableClasse.Count - 1
					l_Valeur = l_Valeur & l_tabValeur(IndiceVariableCLASSE(i)) & "§"
				Next
				l_Valeur = l_Valeur.Remove(l_Valeur.Length - 1, 1)
				' Only the previous row's key is compared. Consecutive equal keys reuse the last
				' index without calling MyCl.Add. A changed key takes the index returned by
				' MyCl.Add, and Fcl.Add ignores an index already present, so rows append to that
				' existing bucket.
				If l_Valeur <> ValDef Then
					Classe = gcl.MyCl.Add(l_Valeur)
					gcl.Fcl.Add(Classe)
					Classe_i_1 = Classe
					ValDef = l_Valeur
				Else
					Classe = Classe_i_1
				End If
				Gcl.Fcl(Classe).AddLigne(Ligne)
			Next
		Else
			' Without class columns, every row goes into the single group 0.
			For Ligne As Integer = 1 To mTa.N
				Gcl.Fcl(0).AddLigne(Ligne)
			Next
		End If

		'DELETE DE LA TABLE DE SORTIE SI ELLE EXISTE
		If mFicOut = "" Then mFicOut = RenvoiFichier("TEMP._ResStat", ".selrazo", False)
		' Removes any earlier output so the table is built from scratch.
		File.Delete(mFicOut)

		Vars = New MyVariables
		' Class output columns are cloned from the source attributes so they keep their original
		' characteristics.
		Dim L_Vars As MyVariables = mTa.VariablesAttributs 'CONSERVER POUR STOCKER LES CARACTERISTIQUES DES VARIABLES CLASSES
		For i As Integer = 0 To ListeVariableClasse.Count - 1
			l_Var = L_Vars.Variable(ListeVariableClasse(i)).Clone
			Vars.Add(l_Var)
			IndiceVariableCLASSEOut.Add(Vars.Count - 1) 'STOCKE, DANS LA TABLE DE SORTIE, LA POSITION DES VARIABLES CLASSES
		Next
		For i As Integer = 0 To ListeVariableSTATOut.Count - 1  'AJOUT DES NOUVELLES VARIABLES
			l_VarOut = New MyVariable
			' The output name comes from the AS alias, or from the raw item text, made valid by
			' GetValideVarName. The label keeps the original text, and the list is updated to the
			' final name.
			l_VarOut.Nom = Vars.GetValideVarName(ListeVariableSTATOut(i))
			l_VarOut.mType = MyVariable.TypeDeVariable.Numeric
			l_VarOut.Label = ListeVariableSTATOut(i)
			Vars.Add(l_VarOut)
			ListeVariableSTATOut(i) = l_VarOut.Nom
			IndiceVariableSTATOut.Add(Vars.Count - 1) 'STOCKE, DANS LA TABLE DE SORTIE, LA POSITION DES VARIABLES NUMERIQUES
		Next
		TableSortie = New MyTable()
		TableSortie.NouveauFichier = mFicOut
		' The output is written with the same encoding as the input.
		TableSortie.EncodeOUT = mTa.EncodeIN

		' The input is split before CalculeFonc because that method reads rows from the chunk
		' tables; the chunks are removed only after all groups are written.
		ExploseFichier
		For i As Integer = 0 To Gcl.Count - 1
			CalculeFonc(i)
		Next
		CloseAndDeletePages

		' Finalises and closes the output, then closes the temporary input and deletes its file.
		TableSortie.RempliFin
		TableSortie.CloseTable
		mTa.CloseTable
		File.Delete(mTa.Fichier)
	End Sub

	''' <summary>
	''' Aggregates one group. It reads each of the group's rows from its chunk, accumulates sums and
	''' powers for each statistic, turns them into final values in Vars, and appends one output row.
	''' </summary>
	Private Sub CalculeFonc(Index As Integer)
		Dim Ligne As Integer, l_Tab() As String, ITable As Integer, ILigne As Integer, l_F_B As MyFS
		Dim TabSum As New MyDoubleArray
		Dim TabNumObs As New MyRowIDArray, TabNumMiss As New MyRowIDArray
		Dim TabSomInter As New MyDoubleArray
		Dim TabSomInter3 As New MyDoubleArray
		Dim TabMean As New MyDoubleArray
		Dim TabCarre As New MyDoubleArray, TabSTD As New MyDoubleArray
		Dim l_Val As Double

		' Accumulators are recreated on each call, one slot per statistic, so groups never share
		' totals.
		For i As Integer = 0 To ListeVariableSTATOut.Count - 1
			TabCarre.Add(0)
			TabSomInter3.Add(0)
			TabSomInter.Add(0)
			TabNumObs.Add(0)
			TabNumMiss.Add(0)
			TabSum.Add(0)
			TabMean.Add(0)
			TabSTD.Add(0)
		Next

		l_F_B = Gcl.Fcl(Index)
		For ILigneDansClasse As Integer = 0 To l_F_B.Lignes.Count - 1
			Ligne = l_F_B.Lignes(ILigneDansClasse)
			' Converts the table-wide row number into a chunk index and a row number within that
			' chunk.
			GetTableLigne(Ligne, ITable, ILigne)
			l_Tab = mTPages(ITable).RecupLigneTexte(ILigne)
			For Var As Integer = 0 To ListeVariableStat.Count - 1
				' A statistic without a source column counts every row of the group.
				If IndiceVariableSTAT(Var) = -1 Then
					TabNumObs(Var) += 1
				Else
					' A field equal to "," is treated as missing. It is counted in TabNumMiss and
					' excluded from the observation count and every sum.
					If l_Tab(IndiceVariableSTAT(Var)) <> "," Then
						l_Val = CDbl(l_Tab(IndiceVariableSTAT(Var)))
						Select Case ListeFonctions(Var).ToUpper
							Case "SUM", "MEAN", "VAR", "STD"
								TabSum(Var) += l_Val
								TabCarre(Var) += l_Val ^ 2
							Case "MAX"
								' The first non-missing value of the group seeds the extreme, so
								' the result never depends on a starting constant.
								If TabNumObs(Var) = 0 Then
									TabSum(Var) = l_Val
								Else
									If TabSum(Var) < l_Val Then TabSum(Var) = l_Val
								End If
							Case "MIN"
								If TabNumObs(Var) = 0 Then
									TabSum(Var) = l_Val
								Else
									If tabSum(Var) > l_Val Then TabSum(Var) = l_Val
								End If
							Case "SKEWNESS"
								TabSomInter3(Var) += l_Val ^ 3
								TabSum(Var) += l_Val
								TabCarre(Var) += l_Val ^ 2
							Case "KURTOSIS"
								TabSum(Var) += l_Val
								TabSomInter(Var) += l_Val ^ 4
								TabSomInter3(Var) += l_Val ^ 3
								TabCarre(Var) += l_Val ^ 2
						End Select
						' Incremented after the Select so MIN and MAX still see zero on the
						' group's first non-missing value.
						TabNumObs(Var) += 1
					Else
						TabNumMiss(Var) += 1
					End If
				End If
			Next
		Next
		For L_i As Integer = 0 To ListeVariableStat.Count - 1
			Select Case ListeFonctions(L_i).ToUpper
				' SUM accumulates in TabSum, and MIN and MAX keep their running extreme there, so
				' all three are written straight from it.
				Case "SUM", "MIN", "MAX"
					Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = tabSum(L_i).ToString
				Case "MEAN"
					TabMean(L_i) = TabSum(L_i) / TabNumObs(L_i)
					Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabMean(L_i).ToString
				' Population variance: the mean of squares minus the squared mean. For 1, 2, 3:
				' sum 6, squares 14, n 3, mean 2, and 14/3 - 4 = 0.667. When the sum of squares is
				' not positive, the mean is written instead.
				Case "VAR"
					TabMean(L_i) = TabSum(L_i) / TabNumObs(L_i)
					If TabCarre(L_i) > 0 Then
						TabCarre(L_i) = (1 / TabNumObs(L_i)) * TabCarre(L_i) - (TabMean(L_i) ^ 2)
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabCarre(L_i).ToString
					Else
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabMean(L_i).ToString
					End If
				' Square root of the same population variance; for 1, 2, 3 this gives about 0.816.
				Case "STD"
					TabMean(L_i) = TabSum(L_i) / TabNumObs(L_i)
					If TabCarre(L_i) > 0 Then
						TabCarre(L_i) = (1 / TabNumObs(L_i)) * TabCarre(L_i) - (TabMean(L_i) ^ 2)
						TabSTD(L_i) = System.Math.Sqrt(TabCarre(L_i))
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabSTD(L_i).ToString
					Else
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabMean(L_i).ToString
					End If
				' Third central moment from raw sums, (Σx³ - 3mΣx² + 2nm³)/n, not divided by the
				' cubed standard deviation. For 1, 2, 3: (36 - 84 + 48)/3 = 0.
				Case "SKEWNESS"
					TabMean(L_i) = TabSum(L_i) / TabNumObs(L_i)
					If TabCarre(L_i) > 0 Then
						TabSomInter3(L_i) = (1 / TabNumObs(L_i)) * (TabSomInter3(L_i) - (3 * TabMean(L_i)) * TabCarre(L_i) + (2 * TabNumObs(L_i)) * (TabMean(L_i) ^ 3))
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabSomInter3(L_i).ToString
					Else
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabMean(L_i).ToString
					End If
				' Fourth central moment expanded from raw sums: Σx⁴/n - 4mΣx³/n + 6m²Σx²/n - 3m⁴.
				' For 1, 2, 3: 98/3 - 96 + 112 - 48 = 0.667.
				Case "KURTOSIS"
					TabMean(L_i) = TabSum(L_i) / TabNumObs(L_i)
					If TabCarre(L_i) > 0 Then
						TabSomInter(L_i) = (1 / TabNumObs(L_i)) * TabSomInter(L_i) - (4 / TabNumObs(L_i)) * TabMean(L_i) * TabSomInter3(L_i) + (6 / TabNumObs(L_i)) * (TabMean(L_i) ^ 2) * TabCarre(L_i) - (3 * TabMean(L_i) ^ 4)
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabSomInter(L_i).ToString
					Else
						Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabMean(L_i).ToString
					End If
				' Counts non-missing values for a named column, or every row when the column is
				' "*".
				Case "COUNT"
					Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabNumObs(L_i).ToString
				Case "MISSING"
					Vars.Item(IndiceVariableSTATOut(L_i)).Valeur = TabNumMiss(L_i).ToString
			End Select
		Next
		' Class values are taken from the last row read for this group.
		For L_i As Integer = 0 To ListeVariableClasse.Count - 1
			Vars.Item(IndiceVariableCLASSEOut(L_i)).Valeur = l_Tab(IndiceVariableCLASSE(L_i))
		Next
		' Appends the current contents of Vars as one output row.
		TableSortie.RempliTab(Vars, True)
	End Sub

	''' <summary>
	''' Copies the header line into each chunk file, followed by raw pages, and starts a new chunk
	''' after four pages. For example, nine pages give chunks holding pages 1-4, 5-8 and 9.
	''' </summary>
	Private Sub ExploseFichier()
     'Recup de la premiere ligne
     Dim Pi As Integer = 0
     Dim PageCourante As Integer
		Dim PremiereLigne() As Byte

		PremiereLigne = mTa.RecupPremiereLigneBrute
		PageCourante = 0
		Pi = 1
		InitFS(0, PremiereLigne)

		For i As Integer = 1 To mTa.NbPages
			Fil(PageCourante).Write(mTa.GetPage(i))
			Pi += 1
			' The check on i stops an empty trailing chunk from being opened when the page count
			' is a multiple of four.
			If Pi > NBPagesParFichier And i < mTa.NbPages Then
				Pi = 1
				PageCourante += 1
				Fil(Fil.Length - 1).Close()
				FS(FS.Length - 1).Close()
         InitFS(PageCourante, PremiereLigne)
			End If
		Next
		Fil(Fil.Length - 1).Close()
		FS(FS.Length - 1).Close()
		' Reopens the finished chunk files as tables for reading.
		InitPages()
	End Sub
	Private Sub InitFS(k As Integer, PremiereLigne() As Byte)
		' Grows both arrays to index k and keeps the earlier streams.
		ReDim Preserve FS(k), Fil(k)
		Dim FicCourant As String = RenvoiFichier("TEMP._STAT" & k.ToString, ".selrazo", False)
		' Deleted first because FileMode.CreateNew fails if the file already exists.
		File.Delete(FicCourant)
		FS(k) = New FileStream(FicCourant, FileMode.CreateNew, FileAccess.Write, FileShare.None)
		Fil(k) = New BinaryWriter(FS(UBound(FS)), mTa.EncodeIN)
		' Writing a Byte array emits the raw bytes with no length prefix, so each chunk begins
		' with the same first line as the source.
		Fil(k).Write(PremiereLigne)
	End Sub
   ''' <summary>
   ''' Creates one table per chunk file, where the array index equals the ITable value computed by
   ''' GetTableLigne.
   ''' </summary>
   Public Sub InitPages()
     Dim PageCourante As Integer
		ReDim mTPages(FS.Length - 1)

		For PageCourante = 0 To FS.Length - 1
			mTPages(PageCourante) = New MyTable()
			mTPages(PageCourante).Fichier = RenvoiFichier("TEMP._STAT" & PageCourante.ToString, ".selrazo", False)
		Next
	End Sub
  ''' <summary>
  ''' Closes each chunk table and deletes its file, then drops the array references.
  ''' </summary>
  Private Sub CloseAndDeletePages()
     For i As integer = mTPages.Length - 1 to 0 step -1
       mTPages(i).CloseTable
       mTPages(i).EffaceFichier
     Next
		mTPages = Nothing
     FS = Nothing 'NE GERE PAS LA LIBERATION DES OBJETS FILESTREAM
     Fil = Nothing
	End Sub
	''' <summary>
	''' Row numbers are 1-based. With 100 observations per page a chunk holds 400 rows: row 400 maps
	''' to chunk 0, row 400, and row 401 to chunk 1, row 1.
	''' </summary>
	Private Sub GetTableLigne(i As Integer, ByRef ITable As Integer, ByRef ILigne As Integer)
		Dim l_NbLignesParFichier As Integer = NBPagesParFichier * mTa.NbObsPage
		ITable = Math.Floor((i - 1) / l_NbLignesParFichier)
		ILigne = i - (ITable * l_NbLignesParFichier)
	End Sub
	''' <summary>
	''' Ordered list of row numbers; Execute adds them in ascending order.
	''' </summary>
	Public Class MyLignes
		Inherits CollectionBase			'stocke les numéros de lignes (variable classe)
		Default Public Readonly Property Item(Index As Integer) As Integer
			Get
				Return List.Item(Index)
			End Get
		End Property
		Public Sub Add(Index As Integer)
			List.Add(Index)
		End Sub
	End Class
	''' <summary>
	''' Pairs the group buckets in Fcl, keyed by group index, with the key registry MyCl; Count
	''' returns the number of buckets.
	''' </summary>
	Public Class GereClasses
		Public Fcl As New MyFSs
		Public MyCl As New MyClasses
     Public Sub New
     End Sub
     Public Sub Add(Index As Integer)
       Fcl.Add(Index)
     End Sub
     Public Function Count() As Integer
       Return Fcl.Count
     End Function
   End Class
   ''' <summary>Stocke les numéros des lignes de la table appartenant à la même classe</summary>
   Public Class MyFS
     ''' <summary>
     ''' Row numbers of the input table belonging to this group.
     ''' </summary>
     Public Lignes As New MyLignes
     Public ChStock As String = ""		'appartient à une classe donnée
     Public Sub New
     End Sub
     Public Sub AddLigne(Index As Integer)
       Lignes.Add(Index)
     End Sub
   End Class
   ''' <summary>
   ''' Dictionary from group index to bucket; Item returns Nothing for an index that was never
   ''' added.
   ''' </summary>
   Public Class MyFSs
     Inherits DictionaryBase
     Public Sub New
     End Sub
     Default Public ReadOnly Property Item(Index As Integer) As MyFS
       Get
         If Dictionary.Contains(Index) Then
           Return Dictionary(Index)
         Else
           Return Nothing
         End If
       End Get
     End Property
     Public Property ChStock(Index As Integer) As String
       Get
         If Dictionary.Contains(Index) Then
           Return CType(Dictionary(Index), MyFS).ChStock
         Else
           Return Nothing
         End If
       End Get
       Set
         Dim l_FS As MyFS = Dictionary(Index)
         l_FS.ChStock = Value
       End Set
     End Property
     Public Sub Add(Index As Integer)
       ' Adding an index that already exists is ignored, so the rows already in that bucket are
       ' kept.
       If Not Dictionary.Contains(Index) Then
         Dim l_FS As New MyFS
         Dictionary.Add(Index, l_FS)
       End If
     End Sub
     End Class
   ''' <summary>
   ''' ArrayList wrapper that reads its items back as Double.
   ''' </summary>
   Public Class MyDoubleArray
     Inherits ArrayList
     Default Public Overloads Property Item(Index As Integer) As Double
       Get
         Return CType(MyBase.Item(Index), Double)
       End Get
       Set
         MyBase.Item(Index) = Value
       End Set
     End Property
     Public Overloads Sub Add(RowID As Double)
       MyBase.Add(RowID)
     End Sub
     Public Overloads Sub Insert(Index As Integer, RowID As Double)
       MyBase.Insert(Index, RowID)
     End Sub
   End Class
 End Class
