' Implements the MySQL back end of MyDataAccessFactory with the MySql.Data client classes. Each
' query method builds its own MySqlConnection, fills a DataSet through a MySqlDataAdapter and
' closes the connection in a Finally block, so between calls only flags such as Connected and
' IsRSActivated and the filled datasets remain. RequeteSql loads a result into dsData.
' StockRequeteDansTable then checks that result, and StockDansTable turns its columns into
' MyVariables and its rows into calls on Table. Table and view listings go to dsTables and
' dsViews, and GetFirstSheetName reads the first table name from dsTables.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Collections.Generic

Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports Selrazo.Matrice
Imports Selrazo.Editeur
Imports Selrazo.Parseur

Namespace Access
	''' <summary>
	''' Description of MyDataAccessMySQL.
	''' </summary>
	''' <remarks>Exemples de code : 
	''' https://docs.microsoft.com/fr-fr/dotnet/framework/data/adonet/dataadapter-examples-ado-net-code
	''' </remarks>
	Public Class MyDataAccessMySQL
		Inherits MyDataAccessFactory

		Dim mCmd As SqlCommand
		Dim mAdapter As SqlDataAdapter
		Dim tblSchema As DataTable
		Dim dsViews As DataSet
		''' <summary>
		''' Filled by ListeDesTables and read by GetFirstSheetName.
		''' </summary>
		Public dsTables As DataSet
		''' <summary>
		''' Result of the last RequeteSql call, read by ListeColonnes, StockRequeteDansTable and
		''' StockDansTable.
		''' </summary>
		Public dsData As DataSet

		Public Sub New()
		End Sub

		''' <summary>
		''' Opens a connection only to test it and closes it at once, so Connected records that the
		''' server was reachable, not that a connection is held open. The Finally block also runs
		''' before each Return False.
		''' </summary>
		Public Overrides Function Connexion() As Boolean
			ConnectionString = GetConnectionString()
			Dim myConnection As New MySqlConnection()
			myConnection.ConnectionString = ConnectionString
			Try
				myConnection.ConnectionString = ConnectionString
			Catch ex As Exception
				Connected = False
				onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
				onInfolog("ERREUR:" & vbTab & ex.Message)
				Return False
			End Try

			Try
				myConnection.Open()
			Catch ex As Exception
				Connected = False
				onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
				onInfolog("ERREUR:" & vbTab & ex.Message)
				Return False
			Finally
				myConnection.Close()
			End Try
			Connected = True
			onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Base)
			Return True
		End Function

		''' <summary>
		''' No connection is kept between calls, so resetting the flag is all there is to close.
		''' </summary>
		Public Overrides Sub CloseConnexion()
			If Connected = True Then
				Connected = False
			End If
		End Sub

		''' <summary>
		''' Errors are not logged here; callers learn of a failure only through IsRSActivated being
		''' False. Because dsData is replaced before the Try block, a failed query leaves it as an
		''' empty DataSet rather than the previous result.
		''' </summary>
		Public Overrides Sub RequeteSql(StrSQL As String)
			dsData = New DataSet()

			Dim myConnection As New MySqlConnection()
			myConnection.ConnectionString = GetConnectionString()
			Try
				myConnection.Open()
				Dim mCmd = myConnection.CreateCommand()
				With mCmd
					' The timeout is in seconds, so long queries may run for up to two minutes.
					.CommandTimeout = 120
					.CommandText = StrSQL
				End With
				Dim mAdapter = New MySqlDataAdapter
				mAdapter.SelectCommand = mCmd
				mAdapter.Fill(dsData)
			Catch ex As Exception
				IsRSActivated = False
				Exit Sub
			Finally
				myConnection.Close()
			End Try

			IsRSActivated = True
		End Sub

		Public Overrides Sub CloseRecordset()
			If IsRSActivated = True Then
				IsRSActivated = False
			End If
		End Sub

		Public Overrides Sub MoveFirst()
			If IsRSActivated = True Then
				' Positions are 1-based, matching the "Obs n" numbering in StockDansTable.
				Position = 1
			End If
		End Sub

		Public Overrides Sub Move(n As Integer)
			If IsRSActivated = True Then
				' Sets an absolute position with no range check.
				Position = n
			End If
		End Sub

		Public Overrides Sub MoveLast()
			If IsRSActivated = True Then
			End If
		End Sub

		Public Overrides Sub MoveNext()
			If IsRSActivated = True Then
				Position = Position + 1
			End If
		End Sub

		Public Overrides Property Provider As Declarations.ProviderEnum
			Get
				Return Declarations.ProviderEnum.MYSQL
			End Get
			Set
			End Set
		End Property

		Public Overrides Function GetProvider() As String
			Return "MySQLProv"

		End Function

		''' <summary>
		''' A ConnectionString that is already set takes priority. Otherwise the string is built,
		''' e.g. Server "db1" and Base "ventes" with no User give "Server=db1;Database=ventes".
		''' Credentials are appended only when User is non-empty.
		''' </summary>
		Public Overrides Function GetConnectionString() As String
			If ConnectionString <> "" Then
				Return ConnectionString
			End If

			ConnexionStr = "Server=" & Server & ";Database=" & Base
			If User <> "" Then
				ConnexionStr = ConnexionStr & ";Uid=" & User & ";Pwd=" & PassWord
			End If

			Return ConnexionStr
		End Function

		Public Overrides Function GetTypeVar(DBType As Object) As MyVariable.TypeDeVariable
			' DBType must be a System.Type, such as DataColumn.DataType. The match is made on its
			' full name, and types not listed, such as System.Byte, fall back to NonDefini.
			Dim TypeS As Type = DBType
			Dim mType As String = TypeS.ToString()

			Select Case mType
				Case "System.Boolean"
					Return MyVariable.TypeDeVariable.[Boolean]
				Case "System.String"
					Return MyVariable.TypeDeVariable.C
				Case "System.Decimal", "System.Double", "System.Single"
					Return MyVariable.TypeDeVariable.[Double]
				Case "System.DateTime"
					Return MyVariable.TypeDeVariable.Datetime
				Case "System.TimeSpan"
					Return MyVariable.TypeDeVariable.Time
				Case "System.[SByte]"
					Return MyVariable.TypeDeVariable.[SByte]
				Case "System.Int16"
					Return MyVariable.TypeDeVariable.Int16
				Case "System.Int32"
					Return MyVariable.TypeDeVariable.Int32
				Case "System.Int64"
					Return MyVariable.TypeDeVariable.Int64
				Case Else
					Return MyVariable.TypeDeVariable.NonDefini
			End Select

		End Function

		''' <summary>
		''' Lister des tables
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub ListeDesTables()
			dsTables = New DataSet()
			LTables = New List(Of String)

			Dim myConnection As New MySqlConnection()
			myConnection.ConnectionString = GetConnectionString()

			Try
				Dim mCmd = myConnection.CreateCommand()
				With mCmd
					.CommandTimeout = 120
					.CommandText = "SHOW TABLES"
				End With
				Dim mAdapter = New MySqlDataAdapter
				mAdapter.SelectCommand = mCmd
				' SHOW TABLES returns one row per table, with the name in the first column, which
				' is copied into LTables.
				mAdapter.Fill(dsTables)

				Dim i As Integer
				For i = 0 To dsTables.Tables(0).Rows.Count - 1
					LTables.Add(dsTables.Tables(0).Rows(i)(0).ToString())
				Next

			Catch ex As Exception
				IsRSActivated = False
				Exit Sub
			Finally
				myConnection.Close()
			End Try

			' The flag is left False on success as well, so a listing never counts as an active
			' recordset.
			IsRSActivated = False
		End Sub


		Public Function ListeColonnes(table As String) As List(Of DataColumn)
			Dim listCols As New List(Of DataColumn)
			' Doubling backticks keeps the name inside the quoted identifier. LIMIT 1 fetches the
			' column schema with at most one row.
			Me.RequeteSql("SELECT * FROM `" & Replace(table, "`", "``") & "` limit 1")
			Dim dt As DataTable
			Dim dc As DataColumn
			' After a failed query dsData has no tables, so the list comes back empty.
			If dsData IsNot Nothing AndAlso dsData.Tables.Count > 0 Then
				dt = dsData.Tables(0)
				For Each dc In dt.Columns
					listCols.Add(dc)
				Next
			End If
			Return listCols
		End Function

		''' <summary>Lister des vues
		''' 
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub ListeDesVues()
			Dim dSet As New DataSet()
			dsViews = New DataSet()

			Dim myConnection As New MySqlConnection()
			myConnection.ConnectionString = GetConnectionString()

			Try
				myConnection.Open()
				Dim mCmd = myConnection.CreateCommand()
				With mCmd
					.CommandTimeout = 120
					.CommandText = "SHOW VIEWS"
				End With
				Dim mAdapter As New MySqlDataAdapter
				mAdapter.SelectCommand = mCmd
				' The rows go only into dsViews; LTables is not changed.
				mAdapter.Fill(dsViews)
			Catch ex As Exception
				IsRSActivated = False
				Exit Sub
			Finally
				myConnection.Close()
			End Try

			IsRSActivated = False
		End Sub

		''' <summary>
		''' Récupérer le nom du premier onglet (table, vue, xsl ou requete nommée)
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Function GetFirstSheetName() As String
			' The tables are listed again whenever IsRSActivated is False. After a successful
			' RequeteSql, the existing dsTables is used as it stands.
			If IsRSActivated = False Then
				ListeDesTables()
			End If
			' When there are no rows the function returns Nothing.
			If dsTables IsNot Nothing AndAlso dsTables.Tables(0).Rows.Count > 0 Then
				Return dsTables.Tables(0).Rows(0).Item(0).ToString()
			End If

		End Function

		Public Overrides Sub StockRequeteDansTable()
			Try
				' Il y a des données dans le dataset
				If dsData IsNot Nothing Then
					' Est-ce qu'il y a des lignes
					If dsData.Tables(0).Rows.Count > 0 Then
						StockDansTable
					Else
						Throw New InvalidCastException("ERREUR:" & vbTab & "Aucune ligne retournée.")
					End If
				Else
					Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de lecture des données.")
				End If

			Catch ex As InvalidCastException
				' Empty or unreadable results reach the caller as InvalidCastException with the
				' same message. Other errors are only logged.
				Throw New InvalidCastException(ex.Message)
			Catch
				onInfolog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
			End Try

		End Sub

		Private Function GetMaxLengthVar(dt As DataTable, i As Integer) As Integer
			' Starting at 1 keeps the width at least 1 even for columns that are all null or have
			' no rows. For example, values "ab", DBNull and "abcd" give 4.
			Dim charMax As Integer = 1
			Dim dr As DataRow
			Dim nL As Integer
			Dim l As Integer

			l = 0
			Do While l <= dt.Rows.Count - 1
				dr = dt.Rows(l)
				If Not TypeOf dr(i) Is DBNull Then
					nL = dr(i).ToString.Length
					If nL > charMax Then
						charMax = nL
					End If
				End If
				l = l + 1

			Loop

			Return charMax
		End Function

		Public Overrides Sub StockDansTable()
			Dim tabVar As MyVariables
			Dim dt As DataTable
			Dim dc As DataColumn

			If Table Is Nothing Then
				onInfolog("ERREUR:" & vbTab & "Aucune table n'est ouverte")
				Return
			End If

			tabVar = New MyVariables
			dt = dsData.Tables(0)

			Dim tv As MyVariable.TypeDeVariable
			For iCol As Short = 0 To dt.Columns.Count - 1
				dc = dt.Columns(iCol)
				tv = GetTypeVar(dc.DataType)
				If MyVariable.IsTypeNumeric(tv) = True Then
					' Column names are upper-cased and have spaces removed before validation, so
					' "Code Client" becomes a name built from "CODECLIENT". Numeric types get no
					' length, and other types get the longest text found in that column.
					tabVar.Add(tabVar.GetValideVarName(dc.ColumnName.ToUpper.Replace(" ", "")), tv, "", "")
				Else
					Dim iMaxLength As Integer = GetMaxLengthVar(dt, iCol)
					tabVar.Add(tabVar.GetValideVarName(dc.ColumnName.ToUpper.Replace(" ", "")), tv, "", "", iMaxLength)
				End If

			Next
			' The layout must be set with InitTab before any RempliTab call.
			Table.InitTab(tabVar)

			Dim drSc As DataRow
			Dim dr As DataRow
			Dim l As Integer
			Dim v As Integer
			Dim mVariable As MyVariable

			l = 0
			Do While l <= dt.Rows.Count - 1
				dr = dt.Rows(l)

				v = 0
				Do While v <= dt.Columns.Count - 1

					mVariable = tabVar(v)
					If MyVariable.IsTypeNumeric(mVariable.mType) = True Then
						If TypeOf dr(v) Is DBNull Then
							' Null numeric cells are given "," as their value.
							mVariable.Valeur = ","
						Else
							Select Case mVariable.mType
								Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime
									' Date values are stored as OLE Automation date numbers, so
									' noon on 1900-01-01 becomes "2.5", written in the current
									' culture's format.
									mVariable.Valeur = Date.Parse(dr(v).ToString).ToOADate().ToString
								Case MyVariable.TypeDeVariable.Time
									mVariable.Valeur = Date.Parse(dr(v).ToString).ToOADate().ToString
								Case Else
									mVariable.Valeur = dr(v).ToString
							End Select
						End If
					Else
						' Character variables take the cell text, or an empty string for null.
						If mVariable.mType = MyVariable.TypeDeVariable.C Then
							If TypeOf dr(v) Is DBNull Then
								mVariable.Valeur = ""
							Else
								mVariable.Valeur = dr(v).ToString
							End If
						End If

					End If
					v = v + 1
				Loop

				Table.RempliTab(tabVar, True)
				' Position is 1-based, so the third row reports "Obs 3".
				Position = l + 1
				onAffichePanel(0, "Obs " & Position.ToString)

				l = l + 1
			Loop

			' Called once after the last row, when every row has been passed to Table.
			Table.RempliFin()


		End Sub

	End Class
End Namespace
