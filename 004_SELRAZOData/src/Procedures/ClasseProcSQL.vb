' Runs one SQL query against an outside base through an IDataAccess chosen by the PILOTE option
' and saves the rows as a .selrazo table. SetProcOptions builds the query text and fills the
' connection fields from the CONNEXION arguments, with the plain options as fallbacks. It then
' connects, runs the query, stores the result, closes the connection and the table, and raises
' FinDeRequeteSQL. Log and panel messages from the data access object are passed on through this
' class's events, and failures stop the run with MyErreurException.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports ADODB
Imports MySql.Data.MySqlClient
Namespace Procedures

	''' <summary>
	''' Procedure SQL: a query on an outside base, stored as a .selrazo table.
	''' </summary>
	Public Class ClasseProcSQL
		' Pour les requetes SQL
		Public Event InfoLog(ByVal Info As String)
		Public Event FinDeRequeteSQL()
		Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
		Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)


		''' <summary>
		''' Procedure SQL : runs the query (REQUETE TEXTE, or SELECT/FROM/WHERE) on the base the
		''' PILOTE provider opens and stores the rows in the CREATETABLE table. The connection comes
		''' from the CONNEXION arguments or from the SERVEUR, BASE, UTILISATEUR and MOTDEPASSE options.
		''' </summary>
		Public Sub SetProcOptions(ByVal P As MyProc)
			Dim t1 As Date = Now()
			onInfoLog("")
			onInfoLog("NOTE:" & vbTab & "Début de la Proc SQL, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
			onInfoLog("")

			Dim C As MyOption = P.Item("CONNEXION")
			Dim Requete As String = P.Item("REQUETE").Args.Item("TEXTE").GetString("")
			' A REQUETE TEXTE takes precedence; otherwise the query is assembled from its parts,
			' so no SELECT, FROM clients and WHERE age>30 give "Select * From clients Where
			' age>30".
			If Requete = "" And P.Item("FROM").IsInit Then
				Requete = "Select " & P.Item("SELECT").GetString("*") & " From " & P.Item("FROM").GetString("")
				If P.Item("WHERE").IsInit Then Requete &= " Where " & P.Item("WHERE").GetString("")
			End If
			' Without CREATETABLE or any query text nothing runs; only a syntax error is logged.
			If P.Item("CREATETABLE").IsInit And Requete <> "" Then
				Dim Bdd As Access.IDataAccess = Access.MyDataAccessFactory.GetIDataAccess(Access.MyDataAccessFactory.ProviderFromString(P.Item("PILOTE").GetString("")))
				AddHandler Bdd.Infolog, AddressOf onInfoLog
				AddHandler Bdd.AffichePanel, AddressOf onAffichePanel
				' Each connection field takes the CONNEXION argument first and uses the plain
				' option of the same name as its default.
				Dim Base As String = C.Args.Item("NOM").GetString(P.Item("BASE").GetString(""))
				' File providers take a library name or a path, as TabSQL gives them.
				Select Case Bdd.Provider
					Case Declarations.ProviderEnum.EXCEL, Declarations.ProviderEnum.SELRAZO, Declarations.ProviderEnum.TEXT, Declarations.ProviderEnum.DBASES, Declarations.ProviderEnum.SAS
						' A base that is not an existing folder is resolved as a .selrazo file
						' name.
						If Not System.IO.Directory.Exists(Base) Then Base = Config.Fonctions.RenvoiFichier(Base, ".selrazo", False)
				End Select
				Bdd.Base = Base
				Bdd.Server = C.Args.Item("SERVEUR").GetString(P.Item("SERVEUR").GetString(""))
				Bdd.User = C.Args.Item("UTILISATEUR").GetString(P.Item("UTILISATEUR").GetString(""))
				Bdd.PassWord = C.Args.Item("MOTDEPASSE").GetString(P.Item("MOTDEPASSE").GetString(""))
				Bdd.ConnectionString = C.Args.Item("CONNEXIONSTRING").GetString("")
				' HeaderForExcel is set only when CONNEXION is given, and it is true exactly when
				' its HEADER argument is present; the cast requires the object to be a
				' MyDataAccessFactory.
				If C.IsInit Then CType(Bdd, Access.MyDataAccessFactory).HeaderForExcel = C.Args.Item("HEADER").IsInit
				If Not Bdd.Connexion() Then Throw New MyErreurException("La connexion à la base " & Base & " a échoué.", C)

				Bdd.Table = New MyTable
				Bdd.Table.NouveauFichier = Config.Fonctions.RenvoiFichier(P.Item("CREATETABLE").GetString(""), ".selrazo", False)
				onInfoLog("NOTE:" & vbTab & "REQUETE : " & Requete)
				Bdd.RequeteSql(Requete)
				' The connection is closed before throwing, so a failed query does not leave it
				' open.
				If Not Bdd.IsRSActivated Then
					Bdd.CloseConnexion()
					Throw New MyErreurException("La requête " & Requete & " a échoué.", P.Item("REQUETE"))
				End If
				' Rows are stored before the connection closes, and the counts are logged before
				' the table is closed.
				Bdd.StockRequeteDansTable()
				Bdd.CloseConnexion()
				onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & P.Item("CREATETABLE").GetString(""))
				onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Bdd.Table.N, "# ##0") & "   ; NB VAR : " & CStr(Bdd.Table.P))
				Bdd.Table.CloseTable()
				RaiseEvent FinDeRequeteSQL()
			Else
				onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc SQL")
			End If

			onInfoLog("")
			onInfoLog("NOTE:" & vbTab & "Fin de la Proc SQL, le traitement a pris : " & FormatIntervalTemps(Date.Now.Subtract(t1)))
			onInfoLog("")
		End Sub

		Protected Sub onInfoLog(ByVal Info As String)
			RaiseEvent InfoLog(Info)
		End Sub

		''' <summary>
		''' Takes the flags as text and converts them with CBool, so "True", "False" or numeric text
		''' are expected; other text makes CBool throw.
		''' </summary>
		Protected Sub onCompile(ByVal Code As String, ByVal Silent As String, ByVal Forced As String)
			RaiseEvent Compile(Code, CBool(Silent), CBool(Forced))
		End Sub

		Protected Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
			RaiseEvent AffichePanel(Index, Info)
		End Sub

		Private Class MyErreurException
			Inherits System.Exception
			Public Sub New()
				MyBase.New()
			End Sub
			Public Sub New(ByVal message As String)
				MyBase.New(message)
			End Sub
			Public Sub New(ByVal message As String, ByVal Op As MyOption)
				' Prefixes the message with an ERREUR line that names the option and says
				' processing stops, so the log shows two lines.
				MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
			End Sub

			Public Sub New(ByVal message As String, ByVal inner As Exception)
				MyBase.New(message, inner)
			End Sub
		End Class

		Private Class MyAttentionException
			Inherits System.Exception
			Public Sub New()
				MyBase.New()
			End Sub
			Public Sub New(ByVal message As String)
				MyBase.New(message)
			End Sub
			Public Sub New(ByVal message As String, ByVal Op As MyOption)
				' Same layout as MyErreurException, but with ATTENTION lines saying that
				' processing continues.
				MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
			End Sub

			Public Sub New(ByVal message As String, ByVal inner As Exception)
				MyBase.New(message, inner)
			End Sub
		End Class

	End Class
End Namespace
