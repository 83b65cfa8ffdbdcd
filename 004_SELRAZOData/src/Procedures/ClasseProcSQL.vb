Imports Selrazo.Config
Imports Selrazo.Parseur
Imports ADODB
Imports MySql.Data.MySqlClient
Namespace Procedures

	''' <summary>
	''' Event shell for SQL queries: it only raises log, compile, panel and end-of-query events for
	''' the host to handle.
	''' </summary>
	Public Class ClasseProcSQL
		' Pour les requetes SQL
		Public Event InfoLog(ByVal Info As String)
		Public Event FinDeRequeteSQL()
		Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
		Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)


		Protected Sub onInfoLog(ByVal Info As String)
			RaiseEvent InfoLog(Info)
		End Sub

		''' <summary>
		''' Silent and Forced arrive as text and go through CBool, so text that is neither a boolean
		''' nor a number throws InvalidCastException.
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
			''' <summary>
			''' Builds a two-line message, both lines prefixed with ERREUR, naming the option and
			''' stating that processing stops.
			''' </summary>
			Public Sub New(ByVal message As String, ByVal Op As MyOption)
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
			''' <summary>
			''' Same two-line layout as the error message, but prefixed with ATTENTION and stating
			''' that processing continues.
			''' </summary>
			Public Sub New(ByVal message As String, ByVal Op As MyOption)
				MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
			End Sub

			Public Sub New(ByVal message As String, ByVal inner As Exception)
				MyBase.New(message, inner)
			End Sub
		End Class

	End Class
End Namespace
