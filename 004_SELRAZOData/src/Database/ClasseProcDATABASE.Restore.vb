' Handles the CREATE DATABASE and RESTORE DATABASE commands, along with the keyword tests that
' classify a command string. Creation reads the database name (the third word) and the DUMP,
' BUFFER and PATH options, then resolves the folder. It then either registers an empty database or
' registers one and replays a .sql dump into it. Replay reads the dump one character at a time
' through a quote-aware state machine and cuts statements at semicolons that fall outside quoted
' literals. Each statement goes to a CREATE handler or to TraiteSyntaxe while DB.LockChange is
' True and IsNotDump is False. The Is* tests split on single spaces, so they only recognize
' single-spaced text.
Imports Selrazo.Data.Database

Namespace Database

	Partial Public Class ClasseProcDATABASE

		''' <summary>
		''' When IsDumpRequis is True, a command without DUMP is refused; when it is False, such a
		''' command falls through to creating an empty database. Temp(2) keeps the name's original
		''' case because St is not uppercased.
		''' </summary>
		Private Sub GestionCreateRestoreDatabase(ByVal St As String, ByVal IsDumpRequis As Boolean)
			'Son premier mot est CREATE
			'Son Deuxieme mot est DATABASE
			'le troisieme mot est le nom de la database
			Dim Temp() As String = St.Split(" ")
			' The name check comes first, so an existing name stops the whole command with a
			' single warning.
			If Not Declarations.DataBases.DatabaseExiste(Temp(2)) Then
				Dim myListDatabase As New System.Collections.ArrayList
				myListDatabase.Add("BUFFER")
				' The DUMP value is read with BUFFER as its stop word, and surrounding single
				' quotes are removed below.
				Dim dumpBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "DUMP", myListDatabase, True)
				Dim fichierBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWord(St, "BUFFER")
				If dumpBase <> "" Then
					If dumpBase.StartsWith("'") And dumpBase.EndsWith("'") Then
						dumpBase = dumpBase.Substring(1, dumpBase.Length - 2)
					End If
					' The file name returned by RenvoiFichier, not the raw option text, is the one
					' checked for existence and later opened.
					dumpBase = Selrazo.Config.Fonctions.RenvoiFichier(dumpBase, ".sql", False)
					If Not System.IO.File.Exists(dumpBase) Then
						onInfoLogATTENTION("Le fichier .sql " & dumpBase & " n'existe pas.")
						Exit Sub
					End If
				Else
					If IsDumpRequis Then
						onInfoLogATTENTION("Vous devez spécifier un fichier .sql avec l'option DUMP.")
						Exit Sub
					End If
				End If
				myListDatabase.Add("DUMP")
				myListDatabase.Add("BUFFER")
				' PATH is read with DUMP and BUFFER as stop words.
				Dim DBFolderBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "PATH", myListDatabase, True)
				' Quotes are stripped only when the value has at least two characters.
				If DBFolderBase.Length > 1 Then
					If DBFolderBase.StartsWith("'") And DBFolderBase.EndsWith("'") Then
						DBFolderBase = DBFolderBase.Substring(1, DBFolderBase.Length - 2)
					End If
				End If


				' A PATH value registered as a name in mLibs is replaced by the folder mapped to
				' it; any other value is used as a literal directory.
				If Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(DBFolderBase) Then
					DBFolderBase = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs(DBFolderBase)
				End If
				If IO.Directory.Exists(DBFolderBase) Then
					'SPECIFIQUE AU CREATE
					If DataBases.IsDatabasePath(DBFolderBase) Then
						Dim baseExistante As MyDatabase = DataBases.GetDatabase(DBFolderBase)
						onInfoLogATTENTION("La base de données " & baseExistante.DatabaseName & " utilise déjà le répertoire :")
						onInfoLogATTENTION(DBFolderBase)

					Else
						If dumpBase <> "" Then
							' The default of 1024 is replaced only when the BUFFER value is
							' numeric, and this value is passed to every GestionCreate* handler
							' during replay.
							Dim buffer As Integer = 1024
							If IsNumeric(fichierBase) Then
								buffer = Integer.Parse(fichierBase)
							End If
							' The dump starts with its code page as 4 raw bytes (GestionDumpDataBase).
							Dim myBytesTable(3) As Byte
							Using FSReadFileEncoding As New IO.FileStream(dumpBase, System.IO.FileMode.Open)
								FSReadFileEncoding.Read(myBytesTable, 0, 4)
							End Using
							' Example: header bytes E4 04 00 00 give 1252 on a little-endian
							' machine, and GetEncoding(1252) then supplies both the reader's
							' encoding and the encoding name stored for the database.
							Dim numEncoding As Integer = BitConverter.ToInt32(myBytesTable, 0)


							Dim encodingDump As System.Text.Encoding = System.Text.Encoding.GetEncoding(numEncoding)

							' The database is registered and assigned to DB before replay, and
							' LockChange and IsNotDump stay switched for the whole replay.
							DataBases.AddDB(Temp(2), DBFolderBase, False, encodingDump.BodyName)
							DB = DataBases.item(Temp(2))
							DB.LockChange = True
							IsNotDump = False
							Dim FS As New IO.FileStream(dumpBase, System.IO.FileMode.Open)
							Dim BR As New IO.BinaryReader(FS, encodingDump)
							' The file is reopened with the code page read from its header, after those 4 bytes.
							FS.Seek(4, IO.SeekOrigin.Begin)

							' The bound is the file's byte count; the real end is detected through
							' EndOfStreamException, so the bound only caps the number of passes.
							Dim fileLength As Integer = BR.BaseStream.Length
							Dim outPut As New Text.StringBuilder
							' State 1 means outside a quoted literal and State 2 inside one; Echap
							' tells whether a backslash inside a literal is itself escaped.
							Dim State As Integer = 1
							Dim GapParenthesis As Integer = 0
							Dim Echap As Boolean = False
							Dim Expression As String = ""
							Dim ExpressionPrec As String = ""

							Dim gestionbug1 As Boolean = False
							Try
								For i As Integer = 1 To fileLength
									ExpressionPrec = Expression
									Try
										' After the end of the stream, the next pass forces State
										' 1 and a synthetic ";", so a last statement without a
										' terminator is still dispatched and the loop then exits.
										If gestionbug1 = False Then
											Expression = BR.ReadChar().ToString

											' Outside literals, every character below 32 becomes a
											' space, so line breaks separate words; inside
											' literals, characters are kept as read.
											If CByte(Asc(Expression)) < 32 And State = 1 Then
												Expression = " "
											End If
										Else
											State = 1
											Expression = ";"
										End If

									Catch ex As IO.EndOfStreamException
										' On this pass Expression still holds the previous
										' character; the flag makes the following pass do the
										' flush.
										gestionbug1 = True
									End Try
									' A semicolon ends a statement only outside literals, and it
									' is never appended because the buffer is replaced right after
									' dispatch.
									If Expression = ";" And State = 1 Then
										Dim strcommande As String = outPut.ToString.Trim
										Dim strcommandeIndex As String = ""
										If strcommande.Length > 0 Then
											' The second form is the statement without its first
											' character; every recognizer is tried on the full
											' form first and on this shortened form second.
											strcommandeIndex = strcommande.Remove(0, 1)
										End If
										While strcommande.StartsWith(vbLf) Or strcommande.StartsWith(vbCr)
											strcommande = strcommande.Remove(0, 1)
										End While
										While strcommandeIndex.StartsWith(vbLf) Or strcommandeIndex.StartsWith(vbCr)
											strcommandeIndex = strcommandeIndex.Remove(0, 1)
										End While

										Try
											' The handlers receive BR itself, so anything they
											' read moves the position this loop resumes from. When
											' nothing matches, both forms go to TraiteSyntaxe, the
											' shortened one first.
											If IsCreateMSH(strcommande) Then
												GestionCreateMSH(BR, strcommande, buffer)
											ElseIf IsCreateSELRAZO(strcommande) Then
												GestionCreateSELRAZO(BR, strcommande, buffer)
											ElseIf IsCreateIDX(strcommande) Then
												GestionCreateIDX(BR, strcommande, buffer)
											ElseIf IsCreateMSH(strcommandeIndex) Then
												GestionCreateMSH(BR, strcommandeIndex, buffer)
											ElseIf IsCreateSELRAZO(strcommandeIndex) Then
												GestionCreateSELRAZO(BR, strcommandeIndex, buffer)
											ElseIf IsCreateIDX(strcommandeIndex) Then
												GestionCreateIDX(BR, strcommandeIndex, buffer)
											Else
												TraiteSyntaxe(strcommandeIndex)
												TraiteSyntaxe(strcommande)
											End If
											RaiseEvent DoEvents()
											If gestionbug1 = True Then Exit For
										Catch ex As Exception
											onInfoLog(ex.Message)
										End Try
										' Clearing Expression and ExpressionPrec keeps the
										' consumed ";" from acting as the previous character in
										' the quote and space tests that follow.
										outPut = New Text.StringBuilder
										Expression = ""
										ExpressionPrec = ""
									ElseIf Expression = ";" And State = 2 Then

									End If
									' GapParenthesis counts the characters read inside a literal
									' and drops back to 0 when the literal closes.
									If State = 2 Then GapParenthesis = GapParenthesis + 1

									' Inside a literal, two backslashes in a row toggle Echap.
									' Tracing 'a\\': the second \ sets Echap, so the next ' still
									' closes the literal.
									If Expression = "\" And ExpressionPrec = "\" And State = 2 Then
										Echap = Not Echap
									End If
									' A quote opens a literal only when more than two characters
									' are already buffered and it is not preceded by a backslash.
									If Expression = "'" And State = 1 And outPut.Length > 2 Then
										If ExpressionPrec <> "\" And Echap = False Then
											State = State + 1
										End If
									ElseIf Expression = "'" And State = 2 Then
										' A closing quote is accepted unless a single backslash
										' precedes it; after \\ (Echap True) it does close.
										If ExpressionPrec <> "\" Or Echap = True Then
											State = State - 1
											GapParenthesis = 0
										End If
									End If
									' Echap lasts only until the next character that is not a
									' backslash.
									If Expression <> "\" And Echap = True Then Echap = False
									If Expression = vbLf And State = 1 Then
										Expression = " "
									ElseIf Expression = vbCr And State = 1 Then
										Expression = " "
									End If

									' Outside literals, tabs are dropped and runs of spaces
									' collapse to one, which keeps statements single-spaced for
									' the space-split keyword tests.
									If Expression = vbTab And State = 1 Then

									ElseIf Expression = " " And ExpressionPrec = " " And State = 1 Then

									Else
										outPut.Append(Expression)
									End If

								Next

							Catch ex As Exception
								' After an unexpected error the replay stops, but Finally still
								' closes the reader and the file, and the code after the Try still
								' unlocks and saves.
								Dim valeur As String
								valeur = outPut.ToString
								valeur = valeur.Substring(Math.Max(0, valeur.Length - 200))
							Finally
								br.Close()
								fs.Close()
							End Try
							' The lock is lifted and IsNotDump is restored before SaveAfterDump
							' and onChange run.
							DB.LockChange = False
							IsNotDump = True
							DB.SaveAfterDump()
							DB.onChange()

						Else
							' Without DUMP, an empty database is registered with iso-8859-1 as its
							' encoding name. Success is confirmed by looking the name up again,
							' not by a value returned from AddDB.
							Dim Encoding As System.Text.Encoding = Global.System.Text.Encoding.GetEncoding("iso-8859-1")
							DataBases.AddDB(Temp(2), DBFolderBase, True, Encoding.BodyName)
							If DataBases.DatabaseExiste(Temp(2)) Then
								DB = DataBases.item(Temp(2))
								onInfoLogNOTE("La base de données " & Temp(2) & " a été créée.")
							Else
								onInfoLogATTENTION("La base de données " & Temp(2) & " n'a pas été créée." & " Un problème d'accès au dossier est survenu.")
							End If
						End If
					End If
				Else
					onInfoLogATTENTION("La base de données " & Temp(2) & " n'a pas été créée.")
					' An empty PATH gets a message asking for the option; any other value gets a
					' message naming the missing folder.
					If DBFolderBase = "" Then
						onInfoLogATTENTION("Vous devez spécifier un répertoire avec l'option PATH.")

					Else
						onInfoLogATTENTION("Le répertoire " & DBFolderBase & " n'existe pas.")
					End If
				End If
			Else
				onInfoLogATTENTION("La base de données " & Temp(2) & " existe déjà, utilisez un autre nom.")
			End If
		End Sub
		''' <summary>
		''' Follows the same flow as GestionCreateRestoreDatabase, except that a missing DUMP is
		''' never an error and the code-page header is read through a detected text encoding instead
		''' of as raw bytes.
		''' </summary>
		Private Sub GestionCreateDatabase(ByVal St As String)
			'Son premier mot est CREATE
			'Son Deuxieme mot est DATABASE
			'le troisieme mot est le nom de la database
			Dim Temp() As String = St.Split(" ")
			If Not Declarations.DataBases.DatabaseExiste(Temp(2)) Then
				Dim myListDatabase As New System.Collections.ArrayList
				myListDatabase.Add("BUFFER")
				Dim dumpBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "DUMP", myListDatabase, True)
				Dim fichierBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWord(St, "BUFFER")
				If dumpBase <> "" Then
					If dumpBase.StartsWith("'") And dumpBase.EndsWith("'") Then
						dumpBase = dumpBase.Substring(1, dumpBase.Length - 2)
					End If
					dumpBase = Selrazo.Config.Fonctions.RenvoiFichier(dumpBase, ".sql", False)
					If Not IO.File.Exists(dumpBase) Then
						onInfoLogATTENTION("Le fichier .sql " & dumpBase & " n'existe pas.")
						Exit Sub
					End If
				End If
				' The stop list is cleared before PATH is read, so it holds only DUMP and BUFFER.
				myListDatabase.Clear()
				myListDatabase.Add("DUMP")
				myListDatabase.Add("BUFFER")
				Dim DBFolderBase As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "PATH", myListDatabase, True)
				If DBFolderBase.Length > 1 Then
					If DBFolderBase.StartsWith("'") And DBFolderBase.EndsWith("'") Then
						DBFolderBase = DBFolderBase.Substring(1, DBFolderBase.Length - 2)
					End If
				End If
				'se base est - elle dans BASES ?
				If Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(DBFolderBase) Then
					DBFolderBase = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs(DBFolderBase)
				End If
				If IO.Directory.Exists(DBFolderBase) Then
					'SPECIFIQUE AU CREATE
					If Declarations.DataBases.IsDatabasePath(DBFolderBase) Then
						Dim baseExistante As MyDatabase = DataBases.GetDatabase(DBFolderBase)
						onInfoLogATTENTION("La base de données " & baseExistante.DatabaseName & " utilise déjà le répertoire :")
						onInfoLogATTENTION(DBFolderBase)

					Else
						If dumpBase <> "" Then
							Dim buffer As Integer = 1024
							If IsNumeric(fichierBase) Then
								buffer = Integer.Parse(fichierBase)
							End If
							' Définir BinaryReader : renvoie un caractère et nécessite un encoding adapté car un caractère peut avoir une taille suppérieure à un octet;
							'GESTION ENCODAGE ANSI ou UNICODE
							Dim encoding As System.Text.Encoding = Selrazo.Config.MyEncoding.GetFileEncoding(DumpBase)
							Dim FSReadFileEncoding As New IO.FileStream(DumpBase, System.IO.FileMode.Open)
							Dim BRReadFileEncoding As New IO.BinaryReader(FSReadFileEncoding, encoding)
							Dim nboct As Int16 = Selrazo.Config.MyEncoding.GetNbOctetEncoding(encoding)
							If nboct >= 2 Then
								BRReadFileEncoding.ReadChar()
							End If
							Dim caracterEncoding1 As Char = BRReadFileEncoding.ReadChar
							Dim caracterEncoding2 As Char = BRReadFileEncoding.ReadChar
							Dim caracterEncoding3 As Char = BRReadFileEncoding.ReadChar
							Dim caracterEncoding4 As Char = BRReadFileEncoding.ReadChar
							Dim myBytesTable(3) As Byte
							' Each of the next four characters becomes one byte through Asc, and
							' the four bytes form the Int32 code page. For example, codes 233,
							' 253, 0, 0 give 65001 on a little-endian machine (233 + 253 × 256).
							myBytesTable(0) = Asc(caracterEncoding1)
							myBytesTable(1) = Asc(caracterEncoding2)
							myBytesTable(2) = Asc(caracterEncoding3)
							myBytesTable(3) = Asc(caracterEncoding4)
							Dim numEncoding As Integer = BitConverter.ToInt32(myBytesTable, 0)
							brreadFileEncoding.Close()
							fsReadFileEncoding.Close()


							Dim encodingDump As System.Text.Encoding = System.Text.Encoding.GetEncoding(numEncoding)

							DataBases.AddDB(Temp(2), DBFolderBase, False, encodingDump.BodyName)
							DB = DataBases.item(Temp(2))
							DB.LockChange = True
							IsNotDump = False
							' The file is reopened with the code page taken from the header; 3
							' characters are skipped when the detected width is two or more,
							' otherwise 2, before statements are read.
							Dim FS As New IO.FileStream(DumpBase, IO.FileMode.Open)
							Dim BR As New IO.BinaryReader(FS, encodingDump)
							If nboct >= 2 Then
								BR.ReadChars(3)
							Else
								BR.ReadChars(2)
							End If

							Dim fileLength As Integer = BR.BaseStream.Length
							Dim outPut As New Text.StringBuilder
							Dim State As Integer = 1
							Dim GapParenthesis As Integer = 0
							Dim Echap As Boolean = False
							Dim Expression As String = ""
							Dim ExpressionPrec As String = ""

							Dim gestionbug1 As Boolean = False
							Try
								' The character loop, statement dispatch and end-of-stream flush
								' below work exactly like those in GestionCreateRestoreDatabase.
								For i As Integer = 1 To fileLength
									ExpressionPrec = Expression
									Try
										If gestionbug1 = False Then
											Expression = BR.ReadChar().ToString

											If CByte(Asc(Expression)) < 32 And State = 1 Then
												Expression = " "
											End If
										Else
											State = 1
											Expression = ";"
										End If

									Catch ex As IO.EndOfStreamException
										gestionbug1 = True
									End Try
									If Expression = ";" And State = 1 Then
										Dim strcommande As String = outPut.ToString.Trim
										Dim strcommandeIndex As String = ""
										If strcommande.Length > 0 Then
											strcommandeIndex = strcommande.Remove(0, 1)
										End If
										While strcommande.StartsWith(vbLf) Or strcommande.StartsWith(vbCr)
											strcommande = strcommande.Remove(0, 1)
										End While
										While strcommandeIndex.StartsWith(vbLf) Or strcommandeIndex.StartsWith(vbCr)
											strcommandeIndex = strcommandeIndex.Remove(0, 1)
										End While

										Try
											If IsCreateMSH(strcommande) Then
												GestionCreateMSH(BR, strcommande, buffer)
											ElseIf IsCreateSELRAZO(strcommande) Then
												GestionCreateSELRAZO(BR, strcommande, buffer)
											ElseIf IsCreateIDX(strcommande) Then
												GestionCreateIDX(BR, strcommande, buffer)
											ElseIf IsCreateMSH(strcommandeIndex) Then
												GestionCreateMSH(BR, strcommandeIndex, buffer)
											ElseIf IsCreateSELRAZO(strcommandeIndex) Then
												GestionCreateSELRAZO(BR, strcommandeIndex, buffer)
											ElseIf IsCreateIDX(strcommandeIndex) Then
												GestionCreateIDX(BR, strcommandeIndex, buffer)
											Else
												TraiteSyntaxe(strcommandeIndex)
												TraiteSyntaxe(strcommande)
											End If
											RaiseEvent DoEvents()
											If gestionbug1 = True Then Exit For
										Catch ex As Exception
											onInfoLog(ex.Message)
										End Try
										outPut = New Text.StringBuilder
										Expression = ""
										ExpressionPrec = ""
									ElseIf Expression = ";" And State = 2 Then

									End If
									If State = 2 Then GapParenthesis = GapParenthesis + 1

									If Expression = "\" And ExpressionPrec = "\" And State = 2 Then
										Echap = Not Echap
									End If
									If Expression = "'" And State = 1 And outPut.Length > 2 Then
										If ExpressionPrec <> "\" And Echap = False Then
											State = State + 1
										End If
									ElseIf Expression = "'" And State = 2 Then
										If ExpressionPrec <> "\" Or Echap = True Then
											State = State - 1
											GapParenthesis = 0
										End If
									End If
									If Expression <> "\" And Echap = True Then Echap = False
									If Expression = vbLf And State = 1 Then
										Expression = " "
									ElseIf Expression = vbCr And State = 1 Then
										Expression = " "
									End If

									If Expression = vbTab And State = 1 Then

									ElseIf Expression = " " And ExpressionPrec = " " And State = 1 Then

									Else
										outPut.Append(Expression)
									End If

								Next

							Catch ex As Exception
								Dim valeur As String
								valeur = outPut.ToString
								valeur = valeur.Substring(Math.Max(0, valeur.Length - 200))
							Finally
								BR.Close()
								fs.Close()
							End Try
							' Unlocking and restoring IsNotDump happen even when the replay loop
							' stopped on an error.
							DB.LockChange = False
							IsNotDump = True
							DB.SaveAfterDump()
							DB.onChange()

						Else
							Dim Encoding As System.Text.Encoding = Global.System.Text.Encoding.GetEncoding("iso-8859-1")
							' As in the restore path, the new database's presence is checked by
							' name after AddDB to decide which message to log.
							DataBases.AddDB(Temp(2), DBFolderBase, True, Encoding.BodyName)
							If DataBases.DatabaseExiste(Temp(2)) Then
								DB = DataBases.item(Temp(2))
								onInfoLogNOTE("La base de données " & Temp(2) & " a été créée.")
							Else
								onInfoLogATTENTION("La base de données " & Temp(2) & " n'a pas été créée." & " Un problème d'accès au dossier est survenu.")
							End If
						End If
					End If
				Else
					onInfoLogATTENTION("La base de données " & Temp(2) & " n'a pas été créée.")
					If DBFolderBase = "" Then
						onInfoLogATTENTION("Vous devez spécifier un répertoire avec l'option PATH.")

					Else
						onInfoLogATTENTION("Le répertoire " & DBFolderBase & " n'existe pas.")
					End If
				End If
			Else
				onInfoLogATTENTION("La base de données " & Temp(2) & " existe déjà, utilisez un autre nom.")
			End If
		End Sub

		''' <summary>
		''' Returns True only for exactly two tokens starting with USE, in any case; "USE  base"
		''' with two spaces splits into three tokens and fails.
		''' </summary>
		Private Function IsUSE(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length = 2 Then
				If Temp(0) = "USE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires at least three tokens, so "CREATE DATABASE" alone returns False and the create
		''' methods can read the name from Temp(2).
		''' </summary>
		Private Function IsCreateDatabase(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "CREATE" And Temp(1) = "DATABASE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Uses the same three-token rule as IsCreateDatabase, with RESTORE as the first word.
		''' </summary>
		Private Function IsRestoreDatabase(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "RESTORE" And Temp(1) = "DATABASE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Uses the same three-token rule, with DROP DATABASE as the first two words.
		''' </summary>
		Private Function IsDropDatabase(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "DROP" And Temp(1) = "DATABASE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Uses the same three-token rule, with EXCLUDE DATABASE as the first two words.
		''' </summary>
		Private Function IsExcludeDatabase(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "EXCLUDE" And Temp(1) = "DATABASE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires INSERT INTO followed by at least one more token.
		''' </summary>
		Private Function IsInsert(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "INSERT" And Temp(1) = "INTO" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires SELECT followed by at least one more token; "SELECT" alone returns False.
		''' </summary>
		Private Function IsSelect(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 1 Then
				If Temp(0) = "SELECT" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' SET is checked at the third position, so "UPDATE t SET x=1" passes, while a table name
		''' containing a space pushes SET out of place.
		''' </summary>
		Private Function IsUpdate(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "UPDATE" And Temp(2) = "SET" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires DELETE FROM followed by at least one more token.
		''' </summary>
		Private Function IsDELETE(ByVal St As String) As Boolean
			Dim Temp() As String = St.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "DELETE" And Temp(1) = "FROM" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires TRUNCATE TABLE followed by at least one more token, such as the table name.
		''' </summary>
		Private Function IsTRUNCATETABLE(ByVal st As String) As Boolean
			Dim Temp() As String = st.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "TRUNCATE" And Temp(1) = "TABLE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires EXCLUDE TABLE followed by at least one more token.
		''' </summary>
		Private Function IsEXCLUDETABLE(ByVal st As String) As Boolean
			Dim Temp() As String = st.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "EXCLUDE" And Temp(1) = "TABLE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires IMPORT TABLE followed by at least one more token.
		''' </summary>
		Private Function IsIMPORTTABLE(ByVal st As String) As Boolean
			Dim Temp() As String = st.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "IMPORT" And Temp(1) = "TABLE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Requires ALTER TABLE followed by at least one more token; the IsAdd* and IsDropIndex
		''' tests refine this shape.
		''' </summary>
		Private Function IsAlterTable(ByVal st As String) As Boolean
			Dim Temp() As String = st.ToUpper.Split(" ")
			If Temp.Length > 2 Then
				If Temp(0) = "ALTER" And Temp(1) = "TABLE" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Takes an already split array and uppercases each token itself, leaving Temp(2), the
		''' table name, unchecked. Needs six tokens, as in ALTER TABLE t ADD PRIMARYKEY col.
		''' </summary>
		Private Function IsAddPrimary(ByVal Temp() As String) As Boolean
			If Temp.Length > 5 Then
				If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "PRIMARYKEY" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function
		''' <summary>
		''' Needs six tokens, as in ALTER TABLE t ADD INDEX name.
		''' </summary>
		Private Function IsAddIndex(ByVal Temp() As String) As Boolean
			If Temp.Length > 5 Then
				If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "INDEX" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function
		''' <summary>
		''' Needs eight tokens, as in ALTER TABLE t ADD NON UNIQUE INDEX name; this form never
		''' satisfies IsAddIndex because its Temp(4) is NON.
		''' </summary>
		Private Function IsAddIndexNonUnique(ByVal Temp() As String) As Boolean
			If Temp.Length > 7 Then
				If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "NON" And Temp(5).ToUpper = "UNIQUE" And Temp(6).ToUpper = "INDEX" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Needs six tokens, as in ALTER TABLE t DROP INDEX name.
		''' </summary>
		Private Function IsDropIndex(ByVal Temp() As String) As Boolean
			If Temp.Length > 5 Then
				If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "DROP" And Temp(4).ToUpper = "INDEX" Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function
	End Class

End Namespace
