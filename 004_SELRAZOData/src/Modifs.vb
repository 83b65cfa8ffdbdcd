' Keeps an ordered list of pending Modif edits to a table and applies them. The Add methods record
' three kinds of change: cell value changes keyed by column and row, column-level changes looked
' up with row -1 (format, length, label, rename, type declaration, drop, syntax), and row inserts
' or deletions. Some Add methods reuse an existing entry for the same key, while others always
' append. Value edits are applied in one of two ways: directly to a database-backed table through
' UpdateRow and AddRow, or by copying a file table into a new temporary file with the edited rows
' re-encoded, whose path is returned. GetSyntaxe and GetDatabaseSyntaxe turn the whole list into
' text by concatenating each entry's own phrase in list order.
Imports System.Collections.Generic
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index


Public Class Modifs
	Inherits CollectionBase


	Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As Modif
		Get
			' Any exception from the underlying list, such as an index outside 0 to Count - 1, is
			' swallowed and Nothing is returned instead.
			Try
				Return Me.List(Index)
			Catch ex As Exception
			End Try
			Return Nothing
		End Get
	End Property
	'---------------------------------------------------------------------------
	Public Overloads Sub Remove(ByVal M As Modif)
		' Matches by reference, not by value, and removes only the first occurrence; a Modif not
		' in the list leaves the list unchanged.
		Dim n As Integer
        For n = 0 To Count - 1
			If Me.item(n) Is M Then
				Me.RemoveAt(n)
				Exit Sub
			End If
        Next n
	End Sub
	'---------------------------------------------------------------------------
	Public Function ModifExiste(ByVal NomCol As String, ByVal NumLigne As Integer) As Boolean
		' Returns True at the first entry whose Existe accepts the column and row; the
		' column-level methods pass -1 as the row.
		Dim M As Modif
		For Each M In Me.List
			If M.Existe(NomCol, NumLigne) Then
				Return True
			End If
		Next M
		Return False
	End Function
	'---------------------------------------------------------------------------------------
	Public Function GetModif(ByVal NomCol As String, ByVal NumLigne As Integer) As Modif
		' Same search as ModifExiste but returns the first matching entry, or Nothing, so when
		' several entries match only the earliest is ever reused by the Add methods.
		Dim M As Modif
		For Each M In Me.List
			If M.Existe(NomCol, NumLigne) Then
				Return M
			End If
		Next M
		Return Nothing
	End Function
	'---------------------------------------------------------------------------------------
	Public Function AddChangeValeur(ByVal Ta As MyTable, ByVal NomCol As String, _
	  ByVal NumLigne As Integer, _
	  ByVal Typ As MyVariable.TypeDeVariable, _
	  ByVal NewValue As String) As Boolean
		' Records or updates a single cell change and returns False only when a database-backed
		' table rejects the edited row, in which case nothing is added to the list.
		Dim M As Modif, B As Boolean
		If Ta.IsDataBaseTable Then
			Dim Col As Integer, Ligne() As String
			Dim Vars As MyVariables = Ta.VariablesAttributs
			' The column index is looked up with the upper-cased name, and the row text is fetched
			' so that the new value can be placed in it for validation.
			col = Ta.mVariables.IndiceVariable(NomCol.ToUpper)
			Ligne = Ta.RecupLigneTexte(NumLigne)
			Ligne(col) = NewValue
			' ValidateRow receives the whole row with the new value in place, together with the
			' row number, so the edit is checked before it is recorded.
			If Not Ta.DataBaseTable.ValidateRow(Ligne, True, NumLigne) Then
				Return False
			End If
		End If
		B = False
		' A second edit of the same cell overwrites the earlier entry's fields instead of adding
		' another, so each cell keeps one entry.
		If Me.ModifExiste(NomCol, NumLigne) Then
			M = Me.GetModif(NomCol, NumLigne)
		Else
			M = New Modif
			B = True
		End If
		M.TypeDeModif = Modif.ModifTyp.ChangeValeur
		M.NomCol = NomCol
		M.NumLigne = NumLigne
		M.Typ = Typ
		M.Valeur = NewValue
		' For date columns the value is stored as its OLE Automation serial number when it parses,
		' e.g. "1900-01-01" becomes "2"; unparseable text is kept as typed and is handled again
		' when the change is applied.
		If MyVariable.IsTypeDate(Typ) AndAlso IsDate(NewValue) Then
			M.Valeur = Date.Parse(NewValue).ToOADate.ToString
		End If
		If B Then Me.List.Add(M)
		Return True
	End Function
	'---------------------------------------------------------------------------------------
	Public Sub AddChangeFormat(ByVal NomCol As String, ByVal F As String)
		Dim M As Modif, B As Boolean
		B = False
		' For format, length and label, an existing row -1 entry for the column is reused and its
		' type overwritten, keeping whatever other fields it already had; a DeclareType entry is
		' left intact and a new entry is appended instead.
		If Me.ModifExiste(NomCol, -1) Then
			M = GetModif(NomCol, -1)
			If M.TypeDeModif = Modif.ModifTyp.DeclareType Then
				M = New Modif
				B = True
			End If
		Else
			M = New Modif
			B = True
		End If
		M.TypeDeModif = Modif.ModifTyp.ChangeFormat
		M.NomCol = NomCol
		M.Format = F
		If B Then Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddChangeLongueur(ByVal NomCol As String, ByVal L As Integer)
		Dim M As Modif, B As Boolean
		B = False
		' Same reuse rule as AddChangeFormat, storing the length instead of the format.
		If Me.ModifExiste(NomCol, -1) Then
			M = GetModif(NomCol, -1)
			If M.TypeDeModif = Modif.ModifTyp.DeclareType Then
				M = New Modif
				B = True
			End If
		Else
			M = New Modif
			B = True
		End If
		M.TypeDeModif = Modif.ModifTyp.ChangeLongueur
		M.NomCol = NomCol
		M.Longueur = L
		If B Then Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddSyntaxe(ByVal NomCol As String, ByVal S As String)
		Dim M As Modif
		' Always appends, so repeated syntax additions for a column each keep their own entry and
		' their order.
		M = New Modif
		M.TypeDeModif = Modif.ModifTyp.AjouteSyntaxe
		M.NomCol = NomCol
		M.Syntaxe = S
		Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddDeclareType(ByVal NomCol As String, ByVal T As MyVariable.TypeDeVariable, ByVal L As Integer, ByVal Label As String, ByVal Format As String)
		Dim M As Modif
		' Always appends a new declaration that carries type, length, label and format together;
		' the format, length and label methods skip such an entry when looking for one to reuse.
		M = New Modif
		M.TypeDeModif = Modif.ModifTyp.DeclareType
		M.NomCol = NomCol
		M.Longueur = L
		M.Label = Label
		M.Format = Format
		M.Typ = T
		Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddChangeLabel(ByVal NomCol As String, ByVal L As String)
		Dim M As Modif, B As Boolean
		B = False
		' As with format and length, a DeclareType entry is never turned into a label change.
		' Any other entry found first for the column is reused.
		If Me.ModifExiste(NomCol, -1) Then
			M = GetModif(NomCol, -1)
			If M.TypeDeModif = Modif.ModifTyp.DeclareType Then
				M = New Modif
				B = True
			End If
		Else
			M = New Modif
			B = True
		End If
		M.TypeDeModif = Modif.ModifTyp.ChangeLabel
		M.NomCol = NomCol
		M.Label = L
		If B Then Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddRename(ByVal NomCol As String, ByVal NewNom As String)
		Dim M As Modif, B As Boolean
		B = False
		' Unlike the format, length and label methods, the rename reuses any entry found for the
		' column, including a DeclareType, whose type then becomes RenameVar.
		If Me.ModifExiste(NomCol, -1) Then
			M = GetModif(NomCol, -1)
		Else
			M = New Modif
			B = True
		End If
		M.TypeDeModif = Modif.ModifTyp.RenameVar
		M.NomCol = NomCol
		M.NewNom = NewNom
		If B Then Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddDrop(ByVal NomCol As String)
		Dim M As Modif
		' Always appends, so dropping the same column twice leaves two entries.
		M = New Modif
		M.TypeDeModif = Modif.ModifTyp.Drop
		M.NomCol = NomCol
		Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddSupprimeLigne(ByVal NumLigne As Integer)
		Dim M As Modif
		' Row deletions, like insertions below, are appended every time with only the row number
		' set, so the same row can appear in several entries.
		M = New Modif
		M.TypeDeModif = Modif.ModifTyp.SupprimeLigne
		M.NumLigne = NumLigne
		Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Sub AddInsertLigne(ByVal NumLigne As Integer)
		Dim M As Modif
		M = New Modif
		M.TypeDeModif = Modif.ModifTyp.InsertLigne
		M.NumLigne = NumLigne
		Me.List.Add(M)
	End Sub
	'---------------------------------------------------------------------------------------
	Public Function GetSyntaxe() As String
		' Concatenates each entry's phrase in list order; for an empty list the function returns
		' Nothing rather than an empty string.
		Dim M As Modif
		For Each M In Me.List
			GetSyntaxe &= M.PhraseMMT
		Next M
	End Function
	''' <summary>
	''' Same concatenation as GetSyntaxe, with each entry producing its text for the given database
	''' table.
	''' </summary>
	Public Function GetDatabaseSyntaxe(ByVal DT As MyDatabaseTable) As String
		Dim M As Modif
		For Each M In Me.List
			GetDatabaseSyntaxe &= M.PhraseDatabase(DT)
		Next M
	End Function
	'---------------------------------------------------------------------------------------
	Public Function IsOnlyChangeValeurs() As Boolean
		' An empty list counts as holding only value changes and returns True.
		Dim M As Modif
		For Each M In Me.List
			If M.TypeDeModif <> Modif.ModifTyp.ChangeValeur Then Return False
		Next M
		Return True
	End Function
	'---------------------------------------------------------------------------------------
	Private Function IsLigneModif(ByVal i As Integer) As Boolean
		' True when any entry's row number equals i, whatever the entry's type.
		Dim M As Modif
		For Each M In Me.List
			If M.mNumLigne = i Then Return True
		Next M
		Return False
	End Function
	Public Function AppliqueChangeFormatLabelNom(ByVal Fic As String, ByVal M As Modif) As String
		' Opens Fic as a table, applies the format, label and name from M to the matching
		' variable, writes every row into a new temporary file and returns that file's path after
		' closing both tables.
		Dim Tab As New MyTable, VarM As MyVariable, NewTad As MyTable
		Tab.Fichier = Fic
		Dim Vars As MyVariables = Tab.VariablesAttributs
		' The loop does not stop at a match, so if several variables share the name the last one
		' is changed; with no match VarM stays Nothing and the rows are copied with the variables
		' as they were.
		For i = 0 To Vars.count - 1
			With Vars(i)
				If .Nom = M.NomCol Then
					VarM = Vars(i)
				End If
			End With
		Next i
		If VarM Is Nothing = False Then
			With VarM
				' Format and label are both copied from M whatever kind of change M records.
				.mFormat = M.mFormat
				.Label = M.mLabel
				' The rename is applied only when the new name is non-empty, differs from the old
				' one, is not already used by another variable and passes the name check;
				' otherwise the old name is kept without any error.
				If M.NomCol <> M.NewNom And M.NewNom <> "" Then
					If Not Vars.VariableExiste(M.NewNom) Then
						If MyVariable.IsValidNomVariable(M.NewNom) Then
							.Nom = M.NewNom
						End If
					End If
				End If
			End With
		End If

		NewTad = New MyTable
		NewTad.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
		' The new table is initialised from the edited variable list, so its header carries the
		' new format, label and name.
		NewTad.InitTab(Vars)
		' When the input and output encodings are equal, rows are copied in their stored form;
		' otherwise each row is decoded to text, loaded into the variables and encoded again for
		' the new file.
		If Tab.EncodeIN.Equals(NewTad.EncodeOUT) Then
			For i = 1 To Tab.N
				NewTad.RempliBrut(Tab.RecupLigne(i))
			Next i
		Else
			Dim Ligne() As String
			For i = 1 To Tab.N
				Ligne = Tab.RecupLigneTexte(i)
				Vars.SetValues(Ligne)
				NewTad.RempliTab(Vars, False)
			Next i
		End If
		NewTad.RempliFin()
		NewTad.CloseTable()
		Tab.CloseTable()
		Return NewTad.Fichier
	End Function


	'---------------------------------------------------------------------------------------
	Private Function GetLignesModif() As MyRowIDArray
		' Collects each distinct row number among the entries, in the order first seen.
		Dim M As Modif
		GetLignesModif = New MyRowIDArray
		For Each M In Me.List
			If GetLignesModif.Contains(M.NumLigne) = False Then
				GetLignesModif.Add(M.NumLigne)
			End If
		Next M
	End Function
	'---------------------------------------------------------------------------------------
	Public Function AppliqueChangeValeurs(ByVal Ta As MyTable) As String
		Dim Lignes As MyRowIDArray, L2() As String, M As Modif, T2 As MyTable
		Dim Vars As MyVariables, NumC As Integer, L As Integer
		' Database tables are updated in place row by row and Nothing is returned; file tables are
		' copied into a new temporary file whose path is returned.
		If Ta.IsDataBaseTable Then
			Vars = Ta.VariablesAttributs
			Lignes = GetLignesModif()
			For k = 0 To Lignes.Count - 1
				L = Lignes(k)
				If IsLigneModif(L) Then
					L2 = Ta.RecupLigneTexte(L)
					' Entries are applied in list order, so if two entries target the same cell
					' the later one wins.
					For Each M In Me.List
						If M.mNumLigne = L Then
							NumC = Ta.mVariables.IndiceVariable(M.mNom)
							' Date values follow one rule here and in every block below: numeric
							' text is taken as an already converted serial number, "," or empty is
							' kept as is, a parseable date becomes its serial number (e.g.
							' "1900-01-01" gives "2"), and any other text clears the cell.
							If MyVariable.IsTypeDate(M.mTyp) Then
								If IsNumeric(M.mValue) Then
									L2(NumC) = M.mValue
								ElseIf M.mValue = "," Or M.mValue = "" Then
									L2(NumC) = M.mValue
								Else
									If IsDate(M.mValue) Then
										Dim Num As Double = Date.Parse(M.mValue).ToOADate
										L2(NumC) = Num.ToString
									Else
										L2(NumC) = ""
									End If
								End If
							Else
								L2(NumC) = M.mValue
							End If
						End If
					Next M
					' Only the columns that have an entry for this row are passed to UpdateRow, as
					' listed by GetListeColonnesChanged.
					Ta.DataBaseTable.UpdateRow(L, L2, Me.GetListeColonnesChanged(Ta, L))
				End If
			Next k
			Return Nothing
		Else
			Vars = Ta.VariablesAttributs
			T2 = New MyTable
			T2.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
			T2.InitTab(Ta.GetHeader)
			T2.mVariables = Vars.Clone
			' With equal encodings, untouched rows are copied in their stored form and only edited
			' rows are decoded, changed and re-encoded; otherwise every row goes through the
			' decode and re-encode path.
			If Ta.EncodeIN.Equals(T2.EncodeOUT) Then
				For L = 1 To Ta.N
					If IsLigneModif(L) Then
						L2 = Ta.RecupLigneTexte(L)
						For Each M In Me.List
							If M.mNumLigne = L Then
								NumC = Ta.mVariables.IndiceVariable(M.mNom)
								If MyVariable.IsTypeDate(M.mTyp) Then
									If IsNumeric(M.mValue) Then
										L2(NumC) = M.mValue
									ElseIf M.mValue = "," Or M.mValue = "" Then
										L2(NumC) = M.mValue
									Else
										If IsDate(M.mValue) Then
											Dim Num As Double = Date.Parse(M.mValue).ToOADate
											L2(NumC) = Num.ToString
										Else
											L2(NumC) = ""
										End If
									End If
								Else
									L2(NumC) = M.mValue
								End If
							End If
						Next M
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					Else
						T2.RempliBrut(Ta.RecupLigne(L))
					End If
				Next L
			Else
				For L = 1 To Ta.N
					If IsLigneModif(L) Then
						L2 = Ta.RecupLigneTexte(L)
						For Each M In Me.List
							If M.mNumLigne = L Then
								NumC = Ta.mVariables.IndiceVariable(M.mNom)
								If MyVariable.IsTypeDate(M.mTyp) Then
									If IsNumeric(M.mValue) Then
										L2(NumC) = M.mValue
									ElseIf M.mValue = "," Or M.mValue = "" Then
										L2(NumC) = M.mValue
									Else
										If IsDate(M.mValue) Then
											Dim Num As Double = Date.Parse(M.mValue).ToOADate
											L2(NumC) = Num.ToString
										Else
											L2(NumC) = ""
										End If
									End If
								Else
									L2(NumC) = M.mValue
								End If
							End If
						Next M
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					Else
						L2 = Ta.RecupLigneTexte(L)
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					End If
				Next L
			End If
			' RempliFin completes the new file before both tables are closed and the new path is
			' handed back.
			T2.RempliFin()
			T2.CloseTable()
			Ta.CloseTable()
			Return T2.Fichier
		End If

	End Function
	''' <summary>
	''' Returns the column index of each entry on the given row, in list order; a column with
	''' several entries on that row appears several times.
	''' </summary>
	Public Function GetListeColonnesChanged(ByVal Ta As MyTable, ByVal NumLigne As Integer) As MyRowIDArray
		Dim M As Modif, NumC As Integer
		Dim Vars As MyVariables = Ta.VariablesAttributs
		GetListeColonnesChanged = New MyRowIDArray
		For Each M In Me.List
			If M.NumLigne = NumLigne Then
				NumC = Vars.IndiceVariable(M.mNom)
				GetListeColonnesChanged.Add(NumC)
			End If
		Next M
	End Function
	Public Function AppliqueChangeValeurs(ByVal Ta As MyTable, ByVal NumLigne As Integer) As String
		Dim i As Integer, L As Integer, M As Modif, T2 As MyTable
		Dim L2() As String, NumC As Integer
		Dim Vars As MyVariables
		If Ta.IsDataBaseTable Then
			Vars = Ta.VariablesAttributs
			' For an existing row, every entry in the list is applied without checking its row
			' number, while the columns reported to UpdateRow are only those with entries on
			' NumLigne.
			If NumLigne <= Ta.N Then
				L2 = Ta.RecupLigneTexte(NumLigne)
				For Each M In Me.List
					NumC = Vars.IndiceVariable(M.mNom)
					If MyVariable.IsTypeDate(M.mTyp) Then
						If IsNumeric(M.mValue) Then
							L2(NumC) = M.mValue
						ElseIf M.mValue = "," Or M.mValue = "" Then
							L2(NumC) = M.mValue
						Else
							If IsDate(M.mValue) Then
								Dim Num As Double = Date.Parse(M.mValue).ToOADate
								L2(NumC) = Num.ToString
							Else
								L2(NumC) = ""
							End If
						End If
					Else
						L2(NumC) = M.mValue
					End If
				Next M
				Ta.DataBaseTable.UpdateRow(NumLigne, L2, Me.GetListeColonnesChanged(Ta, NumLigne))
			Else
				' A row number past the end builds a new row from each variable's current Valeur,
				' applies every entry, and adds it with AddRow.
				ReDim L2(Vars.Count - 1)
				For i = 0 To Vars.Count - 1
					L2(i) = Vars.Item(i).Valeur
				Next i
				For Each M In Me.List
					NumC = Vars.IndiceVariable(M.mNom)
					If MyVariable.IsTypeDate(M.mTyp) Then
						If IsNumeric(M.mValue) Then
							L2(NumC) = M.mValue
						ElseIf M.mValue = "," Or M.mValue = "" Then
							L2(NumC) = M.mValue
						Else
							If IsDate(M.mValue) Then
								Dim Num As Double = Date.Parse(M.mValue).ToOADate
								L2(NumC) = Num.ToString
							Else
								L2(NumC) = ""
							End If
						End If
					Else
						L2(NumC) = M.mValue
					End If
				Next M
				Ta.DataBaseTable.AddRow(L2)
			End If
			Return Nothing
		Else
			Vars = Ta.VariablesAttributs
			T2 = New MyTable
			T2.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
			T2.InitTab(Ta.GetHeader)
			T2.mVariables = Vars.Clone
			If Ta.EncodeIN.Equals(T2.EncodeOUT) Then
				For L = 1 To Ta.N
					' Only NumLigne gets its entries applied; every other row is copied, raw or
					' re-encoded depending on the encodings.
					If L = NumLigne Then
						L2 = Ta.RecupLigneTexte(L)
						For Each M In Me.List
							If M.mNumLigne = L Then
								NumC = Ta.mVariables.IndiceVariable(M.mNom)
								If MyVariable.IsTypeDate(M.mTyp) Then
									If IsNumeric(M.mValue) Then
										L2(NumC) = M.mValue
									ElseIf M.mValue = "," Or M.mValue = "" Then
										L2(NumC) = M.mValue
									Else
										If IsDate(M.mValue) Then
											Dim Num As Double = Date.Parse(M.mValue).ToOADate
											L2(NumC) = Num.ToString
										Else
											L2(NumC) = ""
										End If
									End If
								Else
									L2(NumC) = M.mValue
								End If
							End If
						Next M
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					Else
						T2.RempliBrut(Ta.RecupLigne(L))
					End If
				Next L
			Else
				For L = 1 To Ta.N
					If L = NumLigne Then
						L2 = Ta.RecupLigneTexte(L)
						For Each M In Me.List
							If M.mNumLigne = L Then
								NumC = Ta.mVariables.IndiceVariable(M.mNom)
								If MyVariable.IsTypeDate(M.mTyp) Then
									If IsNumeric(M.mValue) Then
										L2(NumC) = M.mValue
									ElseIf M.mValue = "," Or M.mValue = "" Then
										L2(NumC) = M.mValue
									Else
										If IsDate(M.mValue) Then
											Dim Num As Double = Date.Parse(M.mValue).ToOADate
											L2(NumC) = Num.ToString
										Else
											L2(NumC) = ""
										End If
									End If
								Else
									L2(NumC) = M.mValue
								End If
							End If
						Next M
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					Else
						L2 = Ta.RecupLigneTexte(L)
						Vars.SetValues(L2)
						T2.RempliTab(Vars, False)
					End If
				Next L
			End If
			' When NumLigne is past the last row, a new row is built from the variables' current
			' values with every entry applied, and it is appended after all copied rows.
			If NumLigne > Ta.N Then
				Dim Ligne(Vars.Count - 1) As String
				For i = 0 To Vars.Count - 1
					Ligne(i) = Vars.Item(i).Valeur
				Next i
				For Each M In Me.List
					NumC = Ta.mVariables.IndiceVariable(M.mNom)
					If MyVariable.IsTypeDate(M.mTyp) Then
						If IsNumeric(M.mValue) Then
							Ligne(NumC) = M.mValue
						ElseIf M.mValue = "," Or M.mValue = "" Then
							Ligne(NumC) = M.mValue
						Else
							If IsDate(M.mValue) Then
								Dim Num As Double = Date.Parse(M.mValue).ToOADate
								Ligne(NumC) = Num.ToString
							Else
								Ligne(NumC) = ""
							End If
						End If
					Else
						Ligne(NumC) = M.mValue
					End If
				Next M
				Vars.SetValues(Ligne)
				T2.RempliTab(Vars, False)
			End If
			T2.RempliFin()
			T2.CloseTable()
			Ta.CloseTable()
			Return T2.Fichier
		End If
	End Function


End Class
